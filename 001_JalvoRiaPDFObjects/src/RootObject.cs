/*
 * Builds the document catalog, whose Pages entry refers to the page tree root.
 */
namespace JalvoRia.PDF.Objects
{
	public class RootObject : PDFObject
	{
		public RootObject()
		{
		}

		public RootObject(PagesObject pages) : base()
		{
			m_Dictionary = new DictionaryObject();
			m_Dictionary["Type"] = "/Catalog";
			m_Dictionary["Pages"] = new ReferenceObject(pages);
		}

		public override string ToString()
		{
			return base.ToString() + "(Root)";
		}
	}
}
