/*
 * Everything is built in ExampleForm's constructor. The fill editor sits at the top left, with the
 * preview to its right. The two buttons are stacked under the preview, and a property grid over an
 * Appearance object sits right of the preview. The form's client size is then fitted around all of
 * them.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using Nevron.Editors;
using Nevron.GraphicsCore;

namespace EditorsExample
{
	/// <summary>
	/// A fill style editor with a live preview beside it; a fill button and a stroke button that open the style
	/// dialogs; and a property grid whose fill, stroke and text styles open the same dialogs. The controls'
	/// evaluation screen comes first.
	/// </summary>
	static class Program
	{
		[STAThread]
		static void Main()
		{
			Application.Run(new ExampleForm());
		}
	}

	class Appearance
	{
		/// <summary>
		/// Each Editor attribute tells the PropertyGrid which UITypeEditor opens for that property.
		/// The defaults give a horizontal white-to-SteelBlue gradient, a black stroke of width 1
		/// and a new text style.
		/// </summary>
		[Editor(typeof(NFillStyleTypeEditor), typeof(UITypeEditor))]
		public NFillStyle Fill { get; set; } = new NGradientFillStyle(GradientStyle.GradientHorizontal, GradientVariant.Variant1, Color.White, Color.SteelBlue);

		[Editor(typeof(NStrokeStyleTypeEditorNoAutomatic), typeof(UITypeEditor))]
		public NStrokeStyle Stroke { get; set; } = new NStrokeStyle(1, Color.Black);

		[Editor(typeof(NTextStyleTypeEditorNoAutomatic), typeof(UITypeEditor))]
		public NTextStyle Text { get; set; } = new NTextStyle();
	}

	class ExampleForm : Form
	{
		public ExampleForm()
		{
			Text = "Style editors";
			NFillStyleEditorUC fillEditor = new NFillStyleEditorUC();
			fillEditor.Location = new Point(10, 10);
			NAppearanceStylePreviewUC preview = new NAppearanceStylePreviewUC();
			preview.Bounds = new Rectangle(fillEditor.Right + 10, 10, 150, 150);
			// The handler is attached before Style is set. The next line also copies the style
			// directly, so the preview starts in step whether or not setting Style raises
			// StyleChanged.
			fillEditor.StyleChanged += delegate { preview.Style = fillEditor.Style; };
			fillEditor.Style = new NGradientFillStyle(GradientStyle.GradientFromCenter, GradientVariant.Variant1, Color.White, Color.SteelBlue);
			preview.Style = fillEditor.Style;

			NFillStyleButton fillButton = new NFillStyleButton();
			fillButton.Text = "Fill...";
			fillButton.Bounds = new Rectangle(preview.Left, preview.Bottom + 10, 150, 30);
			fillButton.FillStyle = new NHatchFillStyle();
			// The preview shows whichever style changed last, the fill editor's or this button's.
			fillButton.FillStyleChanged += delegate { preview.Style = fillButton.FillStyle; };
			NStrokeStyleButton strokeButton = new NStrokeStyleButton();
			strokeButton.Text = "Stroke...";
			strokeButton.Bounds = new Rectangle(preview.Left, fillButton.Bottom + 6, 150, 30);

			PropertyGrid grid = new PropertyGrid();
			// The grid is at least 300 pixels tall, or as tall as the fill editor if that is
			// taller.
			grid.Bounds = new Rectangle(preview.Right + 10, 10, 260, Math.Max(fillEditor.Height, 300));
			grid.SelectedObject = new Appearance();

			Controls.AddRange(new Control[] { fillEditor, preview, fillButton, strokeButton, grid });
			// The client area ends 10 pixels past the grid's right edge and 10 pixels below the
			// lower of the fill editor and the grid.
			ClientSize = new Size(grid.Right + 10, Math.Max(fillEditor.Bottom, grid.Bottom) + 10);
		}
	}
}
