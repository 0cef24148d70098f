/*
 * Hosts a Windows Forms PictureBox that shows a file stretched to its size. Start and stop toggle
 * the box's Enabled state to run or pause animated images.
 */
using System.Windows.Controls;
using System.Windows.Forms;
using UserControl = System.Windows.Controls.UserControl;

namespace TypingTutor.Controls
{
	public partial class PictureControl : UserControl
	{
		public PictureControl()
		{
			InitializeComponent();
		}

		public void LoadImage(string path)
		{
			var image = System.Drawing.Image.FromFile(path);
			PicBox.SizeMode = PictureBoxSizeMode.StretchImage;
			PicBox.Image = image;
		}

		public void StartAnimation()
		{
			PicBox.Enabled = true;
		}
		public void StopAnimation()
		{
			PicBox.Enabled = false;
		}
	}
}
