namespace JalvoRia.PDF.Objects
{
	/// <summary>
	/// Indirect reference to an object, written as "n 0 R".
	/// </summary>
	public class ReferenceObject
	{
		protected PDFObject m_Object;

		public ReferenceObject(PDFObject obj)
		{
			m_Object = obj;
		}

		public PDFObject Object
		{
			get
			{
				return m_Object;
			}
		}

		public override string ToString()
		{
			return m_Object.Number + " 0 R";
		}
	}
}
