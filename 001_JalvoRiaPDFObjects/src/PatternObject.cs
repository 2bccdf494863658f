/*
 * Builds a coloured tiling pattern (PaintType 1, TilingType 2) from a TextureBrush. Each tile
 * draws the brush image once, and the brush transform becomes the pattern matrix. The stream draws
 * the image scaled to its size, with steps equal to its width and height, so tiles abut.
 */
namespace JalvoRia.PDF.Objects
{
	using System;
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using System.Text;
	using JalvoRia.PDF.Drawing;

	public class PatternObject : StreamObject
	{
		TextureBrush _brush;
		string _name;

		public string Name
		{
			get { return _name; }
			set { _name = value; }
		}

		internal PatternObject()
			: base()
		{

		}

		internal PatternObject(TextureBrush brush, ImageObject brushImage)
			: this()
		{
			_brush = brush;

			ArrayObject matrix = new ArrayObject(
				brush.Transform.Elements[0],
				brush.Transform.Elements[1],
				brush.Transform.Elements[2],
				brush.Transform.Elements[3],
				brush.Transform.Elements[4],
				brush.Transform.Elements[5]);
			DictionaryObject resource = new DictionaryObject();
			DictionaryObject xobj = new DictionaryObject();
			ArrayObject bbox = new ArrayObject(0, 0,
				brushImage.Width, brushImage.Height);


			m_Dictionary["Type"] = "/Pattern";
			m_Dictionary["PatternType"] = 1;
			m_Dictionary["PaintType"] = 1;
			m_Dictionary["TilingType"] = 2;
			m_Dictionary["Matrix"] = matrix;

			xobj[brushImage.Name] = new ReferenceObject(brushImage);

			resource["ProcSet"] = new ArrayObject("/PDF", "/Text", "/ImageC", "/ImageB", "/ImageI");
			resource["XObject"] = xobj;
			m_Dictionary["Resources"] = resource;

			m_Dictionary["XStep"] = brushImage.Width;
			m_Dictionary["YStep"] = brushImage.Height;
			m_Dictionary["BBox"] = bbox;

			// An image is drawn into a unit square, so a 16 by 8 image is scaled with 16 0 0 8 0 0
			// cm before Do.
			string stream = string.Format("q {0} {1} {2} {3} {4} {5} cm /{6} Do Q",
				brushImage.Width, 0, 0, brushImage.Height, 0, 0,
				brushImage.Name);
			byte[] data = Encoding.ASCII.GetBytes(stream);

			this.m_MemoryStream.Write(data, 0, data.Length);
		}


		/// <summary>
		/// Compares equal to the TextureBrush it was built from, so it can be found by its brush.
		/// </summary>
		public override bool Equals(object obj)
		{
			if (obj is TextureBrush)
				return _brush.Equals(obj);
			return base.Equals(obj);
		}

		public override int GetHashCode()
		{
			return base.GetHashCode();
		}
	}
}
