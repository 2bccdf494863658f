namespace JalvoRia.PDF.Objects
{
	using System;
	using System.IO;

	/// <summary>
	/// Stream object: its dictionary, given its /Length when written, and the bytes of m_MemoryStream.
	/// </summary>
	public class StreamObject : PDFObject
	{
		protected MemoryStream m_MemoryStream;

		public StreamObject() : base()
		{
			m_MemoryStream = new MemoryStream();
			m_Dictionary = new DictionaryObject();
		}

		public override string ToString()
		{
			return base.ToString() + "(Stream)";
		}

		public override void Dispose()
		{
			m_MemoryStream.Dispose();
		}

		internal override void WriteBody(PDFWriter writer)
		{
			m_Dictionary["Length"] = (int)m_MemoryStream.Length;
			writer.Write(m_Dictionary);
			writer.Write("\nstream\n");
			m_MemoryStream.WriteTo(writer.Stream);
			writer.Write("\nendstream");
		}
	}
}
