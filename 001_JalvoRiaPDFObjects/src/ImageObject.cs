/*
 * Turns any System.Drawing image into a PDF image stream. The image is copied into a Bitmap, its
 * size and RGB colour space go into the dictionary, and each pixel, row by row from the top,
 * becomes three bytes. The stream therefore holds width × height × 3 bytes.
 */
namespace JalvoRia.PDF.Objects
{
	using System;
	using System.Drawing;

	/// <summary>
	/// Image XObject: the picture's pixels as 8-bit RGB, transparent parts laid on white.
	/// </summary>
	public class ImageObject : StreamObject
	{
		protected string m_Name;
		protected int m_Width;
		protected int m_Height;

		internal ImageObject(Image image, string name) : base()
		{
			m_Name = name;
			Bitmap bmp = new Bitmap(image);
			m_Width = bmp.Width;
			m_Height = bmp.Height;

			m_Dictionary["Type"] = "/XObject";
			m_Dictionary["Subtype"] = "/Image";
			m_Dictionary["Width"] = m_Width;
			m_Dictionary["Height"] = m_Height;
			m_Dictionary["ColorSpace"] = "/DeviceRGB";
			m_Dictionary["BitsPerComponent"] = 8;

			for (int y = 0; y < m_Height; y++)
			{
				for (int x = 0; x < m_Width; x++)
				{
					Color c = bmp.GetPixel(x, y);
					// Blends onto white: red at alpha 128 keeps R at 255 and gives G and B 255 -
					// 255 × 128 / 255 = 127; alpha 0 gives white.
					m_MemoryStream.WriteByte((byte)(255 - (255 - c.R) * c.A / 255));
					m_MemoryStream.WriteByte((byte)(255 - (255 - c.G) * c.A / 255));
					m_MemoryStream.WriteByte((byte)(255 - (255 - c.B) * c.A / 255));
				}
			}
			bmp.Dispose();
		}

		public override string ToString()
		{
			return base.ToString() + "(Image)";
		}

		public string Name
		{
			get
			{
				return m_Name;
			}
		}

		public int Width
		{
			get
			{
				return m_Width;
			}
		}

		public int Height
		{
			get
			{
				return m_Height;
			}
		}
	}
}
