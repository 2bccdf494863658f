namespace JalvoRia.PDF.Objects
{
	using System;
	using System.Collections;
	using System.Collections.Specialized;

	/// <summary>
	/// PDF dictionary; keys are names without the slash, kept in the order they were first set.
	/// </summary>
	public class DictionaryObject
	{
		protected OrderedDictionary m_Values = new OrderedDictionary();

		/// <summary>
		/// A missing key reads as null.
		/// </summary>
		public object this[string key]
		{
			get
			{
				return m_Values[key];
			}
			set
			{
				m_Values[key] = value;
			}
		}

		public void Remove(string key)
		{
			m_Values.Remove(key);
		}

		public bool ContainsKey(string key)
		{
			return m_Values.Contains(key);
		}

		internal IDictionaryEnumerator GetEnumerator()
		{
			return m_Values.GetEnumerator();
		}
	}
}
