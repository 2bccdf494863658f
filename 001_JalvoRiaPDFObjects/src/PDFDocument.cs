/*
 * Owns one document's object collection. Save commits every object, then writes the header, each
 * object at a recorded byte offset, the xref table built from those offsets, and a trailer naming
 * catalog and information. Pages, catalog and information are added first, so they are objects 1,
 * 2 and 3.
 */
namespace JalvoRia.PDF
{
	using System;
	using System.Collections;
	using System.Globalization;
	using System.IO;
	using JalvoRia.PDF.Objects;

	/// <summary>
	/// A PDF document: its objects, shared resources, page tree, catalog and information.
	/// </summary>
	public class PDFDocument
	{
		protected PDFObjectCollection m_Objects;
		protected ResourceManager m_ResourceManager;
		protected PagesObject m_Pages;
		protected RootObject m_Root;
		protected InfoObject m_Info;

		public PDFDocument() : this(1.4f, false)
		{
		}

		/// <param name="version">PDF version, such as 1.4</param>
		/// <param name="embedFonts">whether fonts are embedded in the file</param>
		public PDFDocument(float version, bool embedFonts)
		{
			m_Objects = new PDFObjectCollection(version);
			m_ResourceManager = new ResourceManager(m_Objects, embedFonts);
			m_Pages = new PagesObject(m_ResourceManager, m_Objects);
			m_Objects.Add(m_Pages);
			m_Root = new RootObject(m_Pages);
			m_Objects.Add(m_Root);
			m_Info = new InfoObject();
			m_Objects.Add(m_Info);
		}

		public PagesObject Pages
		{
			get
			{
				return m_Pages;
			}
		}

		public InfoObject Info
		{
			get
			{
				return m_Info;
			}
		}

		/// <summary>
		/// Writes the file and releases the objects; the document is not used again.
		/// </summary>
		public void Save(string path)
		{
			// A Commit that adds to m_Objects would break this loop, since an ArrayList enumerator
			// throws once its list changes.
			foreach (PDFObject obj in m_Objects)
			{
				obj.Commit();
			}

			using (FileStream stream = new FileStream(path, FileMode.Create))
			{
				PDFWriter writer = new PDFWriter(stream);
				writer.Write("%PDF-" + m_Objects.VersionNumver.ToString("0.0", CultureInfo.InvariantCulture) + "\n%\u00E2\u00E3\u00CF\u00D3\n");
				long [] offsets = new long [m_Objects.Count];
				foreach (PDFObject obj in m_Objects)
				{
					// Numbers run 1..Count in add order, so Number - 1 indexes the array; the
					// stream position is the byte offset.
					offsets[obj.Number - 1] = stream.Position;
					writer.Write(obj.Number + " 0 obj\n");
					obj.WriteBody(writer);
					writer.Write("\nendobj\n");
				}

				long xref = stream.Position;
				// Entry 0 is the free list head; each entry line is exactly 20 bytes.
				writer.Write("xref\n0 " + (m_Objects.Count + 1) + "\n0000000000 65535 f \n");
				foreach (long offset in offsets)
				{
					writer.Write(offset.ToString("0000000000") + " 00000 n \n");
				}
				writer.Write("trailer\n<< /Size " + (m_Objects.Count + 1) + " /Root " + new ReferenceObject(m_Root)
					+ " /Info " + new ReferenceObject(m_Info) + " >>\nstartxref\n" + xref + "\n%%EOF\n");
			}

			foreach (PDFObject obj in m_Objects)
			{
				obj.Dispose();
			}
		}
	}
}
