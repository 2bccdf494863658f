namespace JalvoRia.PDF.Objects
{
	using System;
	using System.Text;

	/// <summary>
	/// PDF text string: a literal string for ASCII text, otherwise UTF-16BE with a byte order mark,
	/// so any character is kept.
	/// </summary>
	public class StringObject
	{
		protected string m_Value;

		public StringObject(string value)
		{
			m_Value = value;
		}

		public string Value
		{
			get
			{
				return m_Value;
			}
		}

		public override string ToString()
		{
			StringBuilder buf = new StringBuilder();
			foreach (char c in m_Value)
			{
				if (c > 126)
				{
					buf.Length = 0;
					buf.Append("<FEFF");
					foreach (char u in m_Value)
					{
						buf.Append(((int)u).ToString("X4"));
					}
					return buf.Append('>').ToString();
				}
				if (c == '\\' || c == '(' || c == ')')
				{
					buf.Append('\\');
				}
				buf.Append(c);
			}
			return "(" + buf + ")";
		}
	}
}
