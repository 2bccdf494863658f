namespace JalvoRia.PDF.Objects
{
	using System;

	/// <summary>
	/// An indirect object of the file: a dictionary, numbered when it joins the collection.
	/// </summary>
	public class PDFObject
	{
		protected DictionaryObject m_Dictionary;
		private int m_Number;

		public PDFObject()
		{
		}

		public DictionaryObject Dictionary
		{
			get
			{
				return m_Dictionary;
			}
		}

		/// <summary>
		/// Object number in the file; 0 until the object is added to the collection.
		/// </summary>
		public int Number
		{
			get
			{
				return m_Number;
			}
			internal set
			{
				m_Number = value;
			}
		}

		/// <summary>
		/// Called for every object before the file is written.
		/// </summary>
		public virtual void Commit()
		{
		}

		/// <summary>
		/// Called for every object after the file is written.
		/// </summary>
		public virtual void Dispose()
		{
		}

		public override string ToString()
		{
			return m_Number + " 0 obj";
		}

		/// <summary>
		/// Writes what stands between "obj" and "endobj".
		/// </summary>
		internal virtual void WriteBody(PDFWriter writer)
		{
			writer.Write(m_Dictionary);
		}
	}
}
