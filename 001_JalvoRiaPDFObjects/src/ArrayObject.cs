/*
 * Holds a PDF array's items in a list that PDFWriter writes in order between brackets.
 */
namespace JalvoRia.PDF.Objects
{
	using System;
	using System.Collections;

	/// <summary>
	/// PDF array.
	/// </summary>
	public class ArrayObject
	{
		protected ArrayList m_Values;

		public ArrayObject(params object [] values)
		{
			m_Values = new ArrayList(values);
		}

		public ArrayList Values
		{
			get
			{
				return m_Values;
			}
		}
	}
}
