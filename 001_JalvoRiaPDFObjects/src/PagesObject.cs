/*
 * Maintains the page tree root, a Kids array of page references kept in step with Count. Pages are
 * created here with fresh resources and registered in the document's object collection.
 */
namespace JalvoRia.PDF.Objects
{
	using System;
	using System.Drawing;

	public class PagesObject : PDFObject
	{
		protected PDFObjectCollection m_Objects;
		protected ArrayObject m_Pages;
		protected ResourceManager m_ResourceManager;

		internal PagesObject(ResourceManager resources, PDFObjectCollection objs) : base()
		{
			m_ResourceManager = resources;
			m_Objects = objs;
			m_Pages = new ArrayObject();

			m_Dictionary = new DictionaryObject();
			m_Dictionary["Type"] = "/Pages";
			m_Dictionary["Count"] = 0;
			m_Dictionary["Kids"] = m_Pages;
			// The default page size is 595 by 842 points, which is A4.
			m_Dictionary["MediaBox"] = new ArrayObject(0f, 0f, 595f, 842f);
			m_Dictionary["Rotate"] = 0;
		}

		public override string ToString()
		{
			return base.ToString() + "(Pages)";
		}


		/// <summary>
		/// ページのサイズです(pt)
		/// </summary>
		public SizeF PaperSize
		{
			get
			{
				ArrayObject a = (ArrayObject)m_Dictionary["MediaBox"];
				return new SizeF((float)a.Values[2], (float)a.Values[3]);
			}
			set
			{
				ArrayObject a = (ArrayObject)m_Dictionary["MediaBox"];
				// This changes the shared box, so every page without its own MediaBox resizes.
				a.Values[2] = value.Width;
				a.Values[3] = value.Height;
			}
		}

		/// <summary>
		/// ページの数を得ます
		/// </summary>
		public int Count
		{
			get
			{
				return m_Pages.Values.Count;
			}
		}

		/// <summary>
		/// ページを得ます
		/// </summary>
		public PageObject this[int idx]
		{
			get
			{
				return (PageObject)((ReferenceObject)m_Pages.Values[idx]).Object;
			}
		}

		public PageObject CreatePage()
		{
			PageObject page = new PageObject(m_Objects);
			page.Parent = this;
			page.Resource = m_ResourceManager.CreateResourcesObject();

			Add(page);

			return page;
		}


		/// <summary>
		/// Registers the page, appends a reference to it, and updates Count.
		/// </summary>
		protected void Add(PageObject page)
		{
			m_Objects.Add(page);
			m_Pages.Values.Add(new ReferenceObject(page));
			m_Dictionary["Count"] = m_Pages.Values.Count;
		}
	}
}
