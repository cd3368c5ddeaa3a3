using System.Drawing;
using System.Windows.Forms;

namespace SAS.CustomTasks
{
	/// <summary>
	/// An item of an IconComboBox: its text and the index of its image in the box's ImageList.
	/// </summary>
	public class IconComboBoxItem
	{
		public IconComboBoxItem(string text, int imageIndex)
		{
			Text = text;
			ImageIndex = imageIndex;
		}

		public string Text { get; private set; }
		public int ImageIndex { get; private set; }

		/// <summary>The combo box shows, finds and reads back an item by its text.</summary>
		public override string ToString()
		{
			return Text;
		}
	}

	/// <summary>
	/// A ComboBox, owner-drawn (DrawMode OwnerDrawFixed), that draws each item's image from its
	/// ImageList before the item's text.
	/// </summary>
	public class IconComboBox : ComboBox
	{
		public ImageList ImageList { get; set; }

		protected override void OnDrawItem(DrawItemEventArgs e)
		{
			e.DrawBackground();
			if (e.Index >= 0)
			{
				IconComboBoxItem item = Items[e.Index] as IconComboBoxItem;
				int left = e.Bounds.Left;
				if (item != null && ImageList != null && item.ImageIndex >= 0 && item.ImageIndex < ImageList.Images.Count)
				{
					ImageList.Draw(e.Graphics, left, e.Bounds.Top, item.ImageIndex);
					left += ImageList.ImageSize.Width + 2;
				}
				using (Brush brush = new SolidBrush(e.ForeColor))
					e.Graphics.DrawString(GetItemText(Items[e.Index]), e.Font, brush, left, e.Bounds.Top);
			}
			e.DrawFocusRectangle();
			base.OnDrawItem(e);
		}
	}
}
