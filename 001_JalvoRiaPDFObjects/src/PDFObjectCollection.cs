namespace JalvoRia.PDF.Objects
{
	using System;
	using System.Collections;

	/// <summary>
	/// The indirect objects of one file, numbered from 1 in the order they are added.
	/// </summary>
	public class PDFObjectCollection : IEnumerable
	{
		protected ArrayList m_Objects = new ArrayList();
		protected float m_Version;

		public PDFObjectCollection(float version)
		{
			m_Version = version;
		}

		/// <summary>
		/// PDF version of the file: standard fonts are used only below 1.5, font subsets from 1.5.
		/// </summary>
		public float VersionNumver
		{
			get
			{
				return m_Version;
			}
		}

		public int Count
		{
			get
			{
				return m_Objects.Count;
			}
		}

		public void Add(PDFObject obj)
		{
			m_Objects.Add(obj);
			obj.Number = m_Objects.Count;
		}

		public IEnumerator GetEnumerator()
		{
			return m_Objects.GetEnumerator();
		}
	}
}
