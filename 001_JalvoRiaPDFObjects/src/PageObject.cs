/*
 * Builds one page dictionary. The page's size falls back to its parent's MediaBox, and its content
 * stream is the Graphics object created on the first GetGraphics call. That Graphics object is
 * registered in the document's object collection, and the page refers to it by reference.
 */
namespace JalvoRia.PDF.Objects
{
	using System;
	using System.Drawing;
	using JalvoRia.PDF.Drawing;
	using Graphics = JalvoRia.PDF.Drawing.Graphics;

	public class PageObject : PDFObject
	{
		protected PDFObjectCollection m_Objects;

		internal PageObject(PDFObjectCollection objs):base()
		{
			m_Objects = objs;
			m_Dictionary = new DictionaryObject();
			m_Dictionary["Type"] = "/Page";
		}

		public override string ToString()
		{
			return base.ToString() + "(Page)";
		}

		/// <summary>
		/// ページのサイズです(pt)
		/// </summary>
		public SizeF PaperSize
		{
			get
			{
				// A page without its own MediaBox inherits the one from its Pages parent.
				ArrayObject a = (ArrayObject)m_Dictionary["MediaBox"];
				if (a == null)
				{
					a = (ArrayObject)Parent.Dictionary["MediaBox"];
				}
				return new SizeF((float)a.Values[2], (float)a.Values[3]);
			}
			set
			{
				ArrayObject a = (ArrayObject)m_Dictionary["MediaBox"];
				if (a == null)
				{
					// Setting a size creates the page's own [0 0 w h] box, which from then on
					// overrides the parent's.
					m_Dictionary["MediaBox"] = a = new ArrayObject(0f, 0f, 0f, 0f);
				}
				a.Values[2] = value.Width;
				a.Values[3] = value.Height;
			}
		}

		/// <summary>
		/// ページの内容。
		/// </summary>
		public ContentObject Content
		{
			get
			{
				if (m_Dictionary["Contents"] == null)
				{
					return null;
				}
				else
				{
					return (ContentObject)((ReferenceObject)m_Dictionary["Contents"]).Object;
				}
			}
			set
			{
				m_Dictionary["Contents"] = new ReferenceObject(value);
			}
		}

		/// <summary>
		/// ページのリソース
		/// </summary>
		public ResourcesObject Resource
		{
			get
			{
				return (ResourcesObject)m_Dictionary["Resources"];
			}
			set
			{
				m_Dictionary["Resources"] = value;
			}
		}

		/// <summary>
		/// ページが登録されている、ページ一覧
		/// </summary>
		public PagesObject Parent
		{
			get
			{
				return (PagesObject)((ReferenceObject)m_Dictionary["Parent"]).Object;
			}
			set
			{
				m_Dictionary["Parent"] = new ReferenceObject(value);
			}
		}

		/// <summary>
		/// ページのグラフィックスオブジェクトを得ます
		/// </summary>
		/// <returns>グラフィックス</returns>
		public Graphics GetGraphics()
		{
			return GetGraphics(null);
		}

		/// <summary>
		/// ページのグラフィックスオブジェクトを得ます
		/// </summary>
		/// <param name="g">Surfaceとして扱うグラフィックスオブジェクト</param>
		/// <returns>グラフィックス</returns>
		public Graphics GetGraphics(System.Drawing.Graphics g)
		{
			// Only the first call creates the Graphics and adds it to the document's objects.
			// Later calls return that same object and ignore g.
			if (this.Content == null)
			{
				this.Content = new Graphics(this, g);
				m_Objects.Add(this.Content);
			}
			return (Graphics)this.Content;
		}
	}
}
