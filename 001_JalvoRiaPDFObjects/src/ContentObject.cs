namespace JalvoRia.PDF.Objects
{
	using System;

	/// <summary>
	/// A page's content stream.
	/// </summary>
	public class ContentObject : StreamObject
	{
		public ContentObject() : base()
		{
		}

		public override string ToString()
		{
			return base.ToString() + "(Content)";
		}

		/// <summary>
		/// Appends content operators; characters up to 255 are written as single bytes.
		/// </summary>
		protected void Append(string operators)
		{
			byte [] data = PDFWriter.GetBytes(operators);
			m_MemoryStream.Write(data, 0, data.Length);
		}
	}
}
