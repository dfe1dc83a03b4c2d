/*
 * Drives the style dialogs, editor user controls, preview renderers, collection, add and object
 * forms, and registry galleries through xUnit, one test at a time, since the assembly disables
 * parallel runs. Every test class sits in the "UI" collection, so its fixture dismisses the modal
 * evaluation form once before any test runs. The nested dialog subclasses press OK from OnShown so
 * that ShowDialog returns with no user. A timer does the same for a dialog that a type editor
 * opens itself. StoredGalleryAfter saves the values of a gallery key, runs an action, reads back
 * what it stored and restores the saved values.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Win32;
using Nevron.Editors;
using Nevron.GraphicsCore;
using Nevron.Utility;
using Nevron.UI.WinForm.Controls;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Nevron.Editors.Tests
{
	/// <summary>
	/// The first control of the process shows the controls' evaluation screen modally; a timer closes it.
	/// </summary>
	public class EvaluationScreenCloser
	{
		/// <summary>
		/// xUnit builds this fixture once, before the first test of the "UI" collection. The timer
		/// has to start before the button is created, because the modal form blocks this thread. A
		/// WinForms timer ticks through the modal form's message loop, so its handler can close
		/// that form and let the constructor go on.
		/// </summary>
		public EvaluationScreenCloser()
		{
			using (Timer closer = new Timer())
			{
				// Ticks every 100 ms until a form with the type name "NNagScreen" is open. The
				// handler returns after closing the first match, so it stops enumerating OpenForms
				// at that point.
				closer.Interval = 100;
				closer.Tick += delegate
				{
					foreach (Form form in Application.OpenForms)
					{
						if (form.GetType().Name == "NNagScreen")
						{
							form.Close();
							return;
						}
					}
				};
				closer.Start();
				// Only the construction matters here, so the button is disposed right away.
				// Leaving the using block then disposes the timer and stops its ticks.
				new Nevron.UI.WinForm.Controls.NButton().Dispose();
			}
		}
	}

	/// <summary>
	/// Binds EvaluationScreenCloser as the shared fixture of every class marked with
	/// Collection("UI").
	/// </summary>
	[CollectionDefinition("UI")]
	public class UICollection : ICollectionFixture<EvaluationScreenCloser>
	{
	}

	[Collection("UI")]
	public class EditorsTests
	{
		// The style dialogs as the type editors open them, pressing OK once shown.
		public class OkStylePreviewEditor : NStylePreviewEditor
		{
			/// <summary>
			/// OK is pressed after base.OnShown, once the dialog is visible, so that ShowDialog
			/// ends through the dialog's own OK path. Controls.Find searches child controls too.
			/// Indexing [0] throws if no control is named "OKButton".
			/// </summary>
			protected override void OnShown(EventArgs e)
			{
				base.OnShown(e);
				((Button)Controls.Find("OKButton", true)[0]).PerformClick();
			}
		}

		/// <summary>
		/// The same self-confirming pattern for NStyleEditor, the dialog that the string format and
		/// image filter tests open without a preview.
		/// </summary>
		public class OkStyleEditor : NStyleEditor
		{
			protected override void OnShown(EventArgs e)
			{
				base.OnShown(e);
				((Button)Controls.Find("OKButton", true)[0]).PerformClick();
			}
		}

		// A collection dialog over a plain list of image filters.
		class FilterCollectionForm : NCollectionForm
		{
			public FilterCollectionForm() : base("Filters", true)
			{
			}

			/// <summary>
			/// The form keeps its items in an empty ArrayList. CollectionFormEditsClonesOfTheItems
			/// replaces the input list directly.
			/// </summary>
			protected override object CreateCollection()
			{
				return new System.Collections.ArrayList();
			}

			/// <summary>
			/// Pressing Add in this form always adds a new blur filter.
			/// </summary>
			protected override object OnAddButtonClicked()
			{
				return new NBlurImageFilter();
			}
		}

		// The add dialog, picking its second type and pressing OK once shown.
		class SecondTypeAddObjectForm : NAddObjectForm
		{
			/// <summary>
			/// Gives the base form an image list of filter icons and the candidate types. The order
			/// of the types array decides which entry each list index picks.
			/// </summary>
			public SecondTypeAddObjectForm(Type[] types) : base("Add Filter", "Filters", NImageFilterIconImageList.CreateSmallImageList(), types)
			{
			}

			protected override void OnShown(EventArgs e)
			{
				base.OnShown(e);
				((ListBox)Controls.Find("NewObjectTypeListBox", true)[0]).SelectedIndex = 1;
				((Button)Controls.Find("ButtonOK", true)[0]).PerformClick();
			}
		}

		// A property grid editor of fills that opens the self-confirming dialog.
		class OkFillTypeEditor : NAttributeTypeEditor
		{
			/// <summary>
			/// Ties the NFillStyle attribute type to the self-confirming preview dialog, so
			/// EditValue returns as soon as that dialog is shown.
			/// </summary>
			public OkFillTypeEditor() : base(typeof(NFillStyle), typeof(OkStylePreviewEditor))
			{
			}
		}

		// The object dialog, pressing OK once shown.
		class OkObjectForm : NObjectForm
		{
			public OkObjectForm() : base(true)
			{
			}

			protected override void OnShown(EventArgs e)
			{
				base.OnShown(e);
				((Button)Controls.Find("ButtonOK", true)[0]).PerformClick();
			}
		}

		[Fact]
		public void FillStyleDialogReturnsTheEditedCopy()
		{
			// Compares colours through ToArgb, because Color equality also compares whether a
			// colour is named, and an edited copy may hold the same ARGB value without the name.
			NGradientFillStyle gradient = new NGradientFillStyle(GradientStyle.GradientVertical, GradientVariant.Variant2, Color.Red, Color.Blue);
			object result;

			// The dialog confirms without any changes, so the result must be a new object that
			// still holds every gradient setting, not the instance that was passed in.
			bool ok = NAttributeTypeEditor.Edit(typeof(OkStylePreviewEditor), typeof(NFillStyle), false, gradient, out result);

			Assert.True(ok);
			NGradientFillStyle edited = Assert.IsType<NGradientFillStyle>(result);
			Assert.NotSame(gradient, edited);
			Assert.Equal(GradientStyle.GradientVertical, edited.Style);
			Assert.Equal(GradientVariant.Variant2, edited.Variant);
			Assert.Equal(Color.Red.ToArgb(), edited.BeginColor.ToArgb());
			Assert.Equal(Color.Blue.ToArgb(), edited.EndColor.ToArgb());
		}

		[Fact]
		public void AutomaticStyleDialogHandsBackNull()
		{
			object result;

			// This overload takes the style before the flag. With the flag set to true, confirming
			// still returns true but puts null into result instead of a style.
			bool ok = NAttributeTypeEditor.Edit(typeof(OkStylePreviewEditor), typeof(NShadowStyle), new NShadowStyle(), true, out result);

			Assert.True(ok);
			Assert.Null(result);
		}

		[Fact]
		public void StringFormatDialogEditsWithoutPreview()
		{
			NStringFormatStyle style = new NStringFormatStyle();
			style.HorzAlign = HorzAlign.Far;
			object result;

			// Uses the dialog without a preview. HorzAlign.Far must survive the round trip through
			// it.
			bool ok = NAttributeTypeEditor.Edit(typeof(OkStyleEditor), typeof(NStringFormatStyle), false, style, out result);

			Assert.True(ok);
			Assert.Equal(HorzAlign.Far, Assert.IsType<NStringFormatStyle>(result).HorzAlign);
		}

		[Fact]
		public void FillEditorSwitchesToThePageOfTheStyle()
		{
			using (NFillStyleEditorUC editor = new NFillStyleEditorUC())
			{
				// The editor follows the concrete type of each style assigned to it: a hatch comes
				// back as a hatch, and a solid colour assigned afterwards comes back as a colour
				// fill.
				editor.Style = new NHatchFillStyle(HatchStyle.Cross, Color.Green, Color.Yellow);

				NHatchFillStyle hatch = Assert.IsType<NHatchFillStyle>(editor.Style);
				Assert.Equal(HatchStyle.Cross, hatch.Style);
				Assert.Equal(Color.Green.ToArgb(), hatch.ForegroundColor.ToArgb());

				editor.Style = new NColorFillStyle(Color.Orange);
				Assert.Equal(Color.Orange.ToArgb(), Assert.IsType<NColorFillStyle>(editor.Style).Color.ToArgb());
			}
		}

		[Fact]
		public void PreviewPaintsTheFill()
		{
			using (NFillStylePreviewRenderer renderer = new NFillStylePreviewRenderer())
			using (Bitmap bitmap = new Bitmap(100, 100))
			using (Graphics graphics = Graphics.FromImage(bitmap))
			{
				renderer.Style = new NColorFillStyle(Color.Red);
				renderer.Render(graphics, new RectangleF(0, 0, 100, 100));

				// A new Bitmap starts as transparent black (ARGB 0). The white pixel at (1, 1)
				// therefore shows that the renderer paints its edge area white itself, while the
				// centre at (50, 50) holds the fill.
				Assert.Equal(Color.Red.ToArgb(), bitmap.GetPixel(50, 50).ToArgb());
				Assert.Equal(Color.White.ToArgb(), bitmap.GetPixel(1, 1).ToArgb());
			}
		}

		[Fact]
		public void PointEditorKeepsLengthsAndUnits()
		{
			using (NPointEditorUC editor = new NPointEditorUC())
			{
				// Each coordinate has its own unit. 2.5 in and 7 mm must come back with the same
				// values and units, not converted into one unit.
				editor.Point = new NPoint(new NLength(2.5f, NGraphicsUnit.Inch), new NLength(7, NGraphicsUnit.Millimeter));

				NPoint point = editor.Point;
				Assert.Equal(2.5f, point.X.Value);
				Assert.Equal(NGraphicsUnit.Inch, point.X.Unit);
				Assert.Equal(7f, point.Y.Value);
				Assert.Equal(NGraphicsUnit.Millimeter, point.Y.Unit);
			}
		}

		[Fact]
		public void SizeAndPointDialogsShowTheUnitsOfTheirManager()
		{
			NMeasurementSystemManager manager = new NMeasurementSystemManager();
			// Inserted at index 0, the "Print" system, whose only unit is "pt", comes first in the
			// manager both editors share. All four unit buttons found across the two editors must
			// then show "pt".
			manager.MeasurementSystems.Insert(0, new NMeasurementSystem("Print", new NMeasurementUnit[] { new NMeasurementUnit("pt", NGraphicsUnit.Point) }));
			NLength length = new NLength(3, NGraphicsUnit.Point);
			using (NSizeEditor sizeEditor = new NSizeEditor(manager))
			using (NPointEditor pointEditor = new NPointEditor(manager))
			{
				sizeEditor.NSize = new NSize(length, length);
				pointEditor.Point = new NPoint(length, length);

				Control[] buttons = sizeEditor.Controls.Find("MeasurementUnitButton", true).Concat(pointEditor.Controls.Find("MeasurementUnitButton", true)).ToArray();
				Assert.Equal(new string[] { "pt", "pt", "pt", "pt" }, buttons.Select(b => b.Text));
			}
		}

		[Fact]
		public void BackgroundEditorWritesTheTabsBackIntoTheStyle()
		{
			using (NBackgroundStyleEditorUC editor = new NBackgroundStyleEditorUC())
			{
				NBackgroundStyle background = new NBackgroundStyle();
				// Only the fill is set. The editor still has to write back every tab, so the frame
				// style comes back as an NStandardFrameStyle as well as the navy fill.
				background.SetAttributeByName("FillStyle", new NColorFillStyle(Color.Navy));

				editor.Style = background;
				NBackgroundStyle edited = Assert.IsType<NBackgroundStyle>(editor.Style);

				Assert.Equal(Color.Navy.ToArgb(), Assert.IsType<NColorFillStyle>(edited.FillStyle).Color.ToArgb());
				Assert.IsType<NStandardFrameStyle>(edited.FrameStyle);
			}
		}
		[Fact]
		public void ImageFiltersDialogKeepsTheFilterOrder()
		{
			NImageFiltersStyle filters = new NImageFiltersStyle();
			filters.Filters.Add(new NGlowImageFilter());
			filters.Filters.Add(new NBlurImageFilter());
			object result;

			// Glow was added before blur. The edited style must keep that order and hold copies
			// rather than the same filter instances.
			bool ok = NAttributeTypeEditor.Edit(typeof(OkStyleEditor), typeof(NImageFiltersStyle), false, filters, out result);

			Assert.True(ok);
			NImageFiltersStyle edited = Assert.IsType<NImageFiltersStyle>(result);
			Assert.Equal(2, edited.Filters.Count);
			Assert.IsType<NGlowImageFilter>(edited.Filters[0]);
			Assert.IsType<NBlurImageFilter>(edited.Filters[1]);
			Assert.NotSame(filters.Filters[0], edited.Filters[0]);
		}

		[Theory]
		[InlineData(typeof(NColorFillStyle))]
		[InlineData(typeof(NGradientFillStyle))]
		[InlineData(typeof(NImageFillStyle))]
		[InlineData(typeof(NHatchFillStyle))]
		[InlineData(typeof(NAdvancedGradientFillStyle))]
		[InlineData(typeof(NStrokeStyle))]
		[InlineData(typeof(NShadowStyle))]
		[InlineData(typeof(NStandardFrameStyle))]
		[InlineData(typeof(NImageFrameStyle))]
		[InlineData(typeof(NBackgroundStyle))]
		[InlineData(typeof(NBackplaneStyle))]
		[InlineData(typeof(NTextStyle))]
		[InlineData(typeof(NFontStyle))]
		[InlineData(typeof(NStringFormatStyle))]
		[InlineData(typeof(NInteractivityStyle))]
		[InlineData(typeof(NNumericValueFormatter))]
		[InlineData(typeof(NDateTimeValueFormatter))]
		public void RegisteredEditorHandsBackAStyleOfTheSameType(Type styleType)
		{
			// Looks up the editor registered for each listed type. Activator needs a public
			// parameterless constructor, and the cast fails for a type that does not implement
			// INAttribute.
			NStyleInfo styleInfo = NStyleInfoCollection.Instance.FindStyleInfoForType(styleType, null);
			using (NStyleEditorUC editor = styleInfo.CreateStyleUserControl())
			{
				editor.Style = (INAttribute)Activator.CreateInstance(styleType);

				Assert.IsType(styleType, editor.Style);
			}
		}
		[Fact]
		public void CollectionFormEditsClonesOfTheItems()
		{
			NBlurImageFilter blur = new NBlurImageFilter();
			using (FilterCollectionForm form = new FilterCollectionForm())
			{
				// Sets the input list directly, loads it into the form, then builds
				// m_CollectionOut. The output holds new instances of the same types in the same
				// order.
				form.m_CollectionIn = new System.Collections.ArrayList(new object[] { blur, new NGlowImageFilter() });
				form.UpdateFromInCollection();
				form.UpdateOutCollection();

				Assert.Equal(2, form.m_CollectionOut.Count);
				Assert.NotSame(blur, form.m_CollectionOut[0]);
				Assert.IsType<NBlurImageFilter>(form.m_CollectionOut[0]);
				Assert.IsType<NGlowImageFilter>(form.m_CollectionOut[1]);
			}
		}

		[Fact]
		public void AddObjectFormCreatesThePickedType()
		{
			using (SecondTypeAddObjectForm form = new SecondTypeAddObjectForm(new Type[] { typeof(NBlurImageFilter), typeof(NGlowImageFilter) }))
			{
				// ShowDialog returns OK because OnShown selects the second type and confirms.
				// NewObject is an instance of that picked type.
				Assert.Equal(DialogResult.OK, form.ShowDialog());
				Assert.IsType<NGlowImageFilter>(form.NewObject);
			}
		}

		[Fact]
		public void FillStyleButtonShowsAPreviewOfACopy()
		{
			using (NFillStyleButton button = new NFillStyleButton())
			{
				NColorFillStyle red = new NColorFillStyle(Color.Red);
				button.Size = new Size(200, 30);
				button.FillStyle = red;

				// The button stores a copy of the style it is given. Its Image shows the fill in
				// the centre and black at the corner pixel (0, 0).
				Assert.NotSame(red, button.FillStyle);
				Bitmap image = (Bitmap)button.Image;
				Assert.Equal(Color.Red.ToArgb(), image.GetPixel(image.Width / 2, image.Height / 2).ToArgb());
				Assert.Equal(Color.Black.ToArgb(), image.GetPixel(0, 0).ToArgb());
			}
		}

		[Fact]
		public void MarginsEditorKeepsTheFourLengths()
		{
			using (NMarginsEditorUC editor = new NMarginsEditorUC())
			{
				// Each side gets a different value and unit, so any swap of sides or units fails
				// one of the four assertions (Left, Top, Right, Bottom).
				editor.Margins = new NMargins(new NLength(1, NGraphicsUnit.Point), new NLength(2, NGraphicsUnit.Pixel), new NLength(3, NGraphicsUnit.Centimeter), new NLength(4, NGraphicsUnit.Inch));

				NMargins margins = editor.Margins;
				Assert.Equal(new NLength(1, NGraphicsUnit.Point), margins.Left);
				Assert.Equal(new NLength(2, NGraphicsUnit.Pixel), margins.Top);
				Assert.Equal(new NLength(3, NGraphicsUnit.Centimeter), margins.Right);
				Assert.Equal(new NLength(4, NGraphicsUnit.Inch), margins.Bottom);
			}
		}
		[Fact]
		public void ImageFillEditorTakesAFileAfterABitmap()
		{
			// Saves an 8 x 8 PNG under a unique temp name. The finally block deletes it even when
			// an assertion fails.
			string path = System.IO.Path.Combine(System.IO.Path.GetTempPath(), Guid.NewGuid() + ".png");
			using (Bitmap picture = new Bitmap(8, 8))
			{
				picture.Save(path, System.Drawing.Imaging.ImageFormat.Png);
			}
			try
			{
				using (NImageFillStyleEditorUC editor = new NImageFillStyleEditorUC())
				{
					// An in-memory bitmap comes first, then a file path. After the switch, the
					// editor must report the new file name.
					editor.Style = new NImageFillStyle(new Bitmap(4, 4));
					editor.Style = new NImageFillStyle(path);

					Assert.Equal(path, Assert.IsType<NImageFillStyle>(editor.Style).FileName);
				}
			}
			finally
			{
				System.IO.File.Delete(path);
			}
		}

		[Fact]
		public void StringFormatPropertyEditorOpensTheStyleDialog()
		{
			NStringFormatStyle style = new NStringFormatStyle();
			style.VertAlign = VertAlign.Far;
			object edited;
			// Presses OK in the dialog that the property editor opens.
			using (Timer presser = new Timer())
			{
				// NStringFormatStyleTypeEditor opens its own dialog, which cannot be subclassed
				// here. The timer therefore clicks OK on the first visible NStyleEditor while
				// EditValue blocks in the modal loop.
				presser.Interval = 50;
				presser.Tick += delegate
				{
					foreach (Form form in Application.OpenForms)
					{
						if (form is NStyleEditor && form.Visible)
						{
							((Button)form.Controls.Find("OKButton", true)[0]).PerformClick();
							return;
						}
					}
				};
				presser.Start();
				// The context and provider are null. The timer is disposed only after EditValue
				// returns.
				edited = new NStringFormatStyleTypeEditor().EditValue(null, null, style);
			}

			Assert.NotSame(style, edited);
			Assert.Equal(VertAlign.Far, Assert.IsType<NStringFormatStyle>(edited).VertAlign);
		}
		[Fact]
		public void PropertyGridEditorEditsAndPaintsTheFill()
		{
			// Both hatch colours are red, so every pixel of the fill is red whatever the pattern.
			// The centre pixel (20, 10) is then red whether it falls on a line or a gap.
			NHatchFillStyle hatch = new NHatchFillStyle(HatchStyle.DiagonalCross, Color.Red, Color.Red);

			object edited = new OkFillTypeEditor().EditValue(null, null, hatch);
			Assert.Equal(HatchStyle.DiagonalCross, Assert.IsType<NHatchFillStyle>(edited).Style);

			using (Bitmap bitmap = new Bitmap(40, 20))
			using (Graphics graphics = Graphics.FromImage(bitmap))
			{
				// PaintValue is given no context, only the hatch, the graphics and the 40 x 20
				// cell it must fill.
				new NFillStyleTypeEditor().PaintValue(new System.Drawing.Design.PaintValueEventArgs(null, hatch, graphics, new Rectangle(0, 0, 40, 20)));
				Assert.Equal(Color.Red.ToArgb(), bitmap.GetPixel(20, 10).ToArgb());
			}
		}

		// Lets the action write the gallery of the name, returns what it stored and puts the user's gallery back.
		static string[] StoredGalleryAfter(string sName, Action action)
		{
			// CreateSubKey opens the key, or creates it if absent, under HKEY_CURRENT_USER. Only
			// the values directly under it are saved into the dictionary.
			string sKey = @"Software\Nevron.Editors\" + sName;
			Dictionary<string, object> saved = new Dictionary<string, object>();
			using (RegistryKey key = Registry.CurrentUser.CreateSubKey(sKey))
			{
				foreach (string sValue in key.GetValueNames())
				{
					saved[sValue] = key.GetValue(sValue);
				}
			}
			try
			{
				action();
				using (RegistryKey key = Registry.CurrentUser.OpenSubKey(sKey))
				{
					// Count must be stored as a DWORD for the int unbox to work. Items are read
					// from Item0 through Item(Count - 1), in order.
					return Enumerable.Range(0, (int)key.GetValue("Count")).Select(i => (string)key.GetValue("Item" + i)).ToArray();
				}
			}
			finally
			{
				// In the finally block the whole key is deleted (no error if it is missing) and
				// recreated with the saved values, whether the action or the read-back failed or
				// not.
				Registry.CurrentUser.DeleteSubKeyTree(sKey, false);
				using (RegistryKey key = Registry.CurrentUser.CreateSubKey(sKey))
				{
					foreach (KeyValuePair<string, object> value in saved)
					{
						key.SetValue(value.Key, value.Value);
					}
				}
			}
		}

		[Fact]
		public void TextStyleEditorShowsTheFontNameAndPreviewsTheSize()
		{
			NTextStyle style = new NTextStyle();
			style.FontStyle.EmSize = new NLength(36, NGraphicsUnit.Point);
			using (NTextStyleEditorUC editor = new NTextStyleEditorUC())
			{
				editor.Style = style;
				// A selected index other than -1 means the style's font name was found in the
				// combo box list.
				Assert.NotEqual(-1, ((NComboBox)editor.Controls.Find("FontNameComboBox", true)[0]).SelectedIndex);
			}

			using (NTextStylePreviewRenderer renderer = new NTextStylePreviewRenderer())
			using (Bitmap bitmap = new Bitmap(200, 200))
			using (Graphics graphics = Graphics.FromImage(bitmap))
			{
				renderer.Style = style;
				renderer.Render(graphics, new RectangleF(0, 0, 200, 200));
				// The rows with ink between the preview's frame lines: about 34 pixels for 36 points.
				int nInkRows = Enumerable.Range(20, 160).Count(y => Enumerable.Range(20, 160).Any(x => bitmap.GetPixel(x, y).R < 128));
				Assert.InRange(nInkRows, 28, 48);
			}
		}

		[Fact]
		public void ImageFrameDialogOpensTheImageFrameEditor()
		{
			using (NStylePreviewEditor dialog = new NStylePreviewEditor())
			{
				// Controls is not searched recursively, so exactly one NImageFrameStyleEditorUC
				// must be a direct child of the dialog.
				dialog.PrepareToEditType(typeof(NImageFrameStyle));

				Assert.Single(dialog.Controls.OfType<NImageFrameStyleEditorUC>());
			}
		}

		[Fact]
		public void BackplaneDialogFitsTheEditorOnceTheStyleIsSet()
		{
			using (NStylePreviewEditor dialog = new NStylePreviewEditor())
			{
				dialog.PrepareToEditType(typeof(NBackplaneStyle));
				// The attribute is set after PrepareToEditType. Find with false looks only at
				// direct children, and the OK button must then sit below the editor's bottom edge.
				dialog.Attribute = new NBackplaneStyle();

				NStyleEditorUC editor = dialog.Controls.OfType<NStyleEditorUC>().Single();
				Assert.True(dialog.Controls.Find("OKButton", false)[0].Top > editor.Bottom);
			}
		}

		[Fact]
		public void BackgroundEditorShowsItsFillPageWhole()
		{
			// A freshly built fill editor gives the reference height. The fill page nested in the
			// background editor must be at least that tall.
			int nFillEditorHeight = new NFillStyleEditorUC().Height;
			using (NBackgroundStyleEditorUC editor = new NBackgroundStyleEditorUC())
			{
				editor.Style = new NBackgroundStyle();

				Assert.True(editor.Controls.Find("NFillStyleEditorUC", true)[0].Height >= nFillEditorHeight);
			}
		}

		[Fact]
		public void AdvancedGradientGalleryKeepsTheAliasOnReload()
		{
			// Stores one gallery item with an alias as its last field. Building the editor and
			// saving again must write that item back unchanged, alias included.
			string[] items = StoredGalleryAfter("AdvancedGradientGallery", delegate
			{
				using (RegistryKey key = Registry.CurrentUser.CreateSubKey(@"Software\Nevron.Editors\AdvancedGradientGallery"))
				{
					key.SetValue("Count", 1);
					key.SetValue("Item0", "FF000000;1;FFFFFFFF;0;0;50;50;50;;Glow");
				}
				using (NAdvancedGradientFillStyleUC editor = new NAdvancedGradientFillStyleUC())
				{
					editor.SaveRegistryInformation();
				}
			});

			Assert.Equal(new string[] { "FF000000;1;FFFFFFFF;0;0;50;50;50;;Glow" }, items);
		}

		[Fact]
		public void AdvancedGradientEditorSelectsTheStoredGradientOfAPredefinedOne()
		{
			string sAlias = null;
			StoredGalleryAfter("AdvancedGradientGallery", delegate
			{
				using (RegistryKey key = Registry.CurrentUser.CreateSubKey(@"Software\Nevron.Editors\AdvancedGradientGallery"))
				{
					key.SetValue("Count", 1);
					// Seeds a stored gradient with the alias "Dusk". Assigning the matching
					// predefined scheme must select this stored entry, which puts its alias into
					// the alias text box.
					key.SetValue("Item0", "FF8B0000;3;FFFFFFFF;48;0;60;18;50;FFFFFFFF;48;0;60;59;79;FFFFFFFF;48;0;60;29;37;;Dusk");
				}
				using (NAdvancedGradientFillStyleUC editor = new NAdvancedGradientFillStyleUC())
				{
					// the predefined gradient holds named colours, the stored one their values
					editor.Style = new NAdvancedGradientFillStyle(AdvancedGradientScheme.WhiteOnRed, 2);
					// sAlias is captured by the delegate. The return value of StoredGalleryAfter
					// is ignored here; the call is used only for its restore.
					sAlias = editor.Controls.Find("AGAliasTextBox", true)[0].Text;
				}
			});

			Assert.Equal("Dusk", sAlias);
		}

		[Fact]
		public void ImageFillEditorStoresTheTypedAlias()
		{
			string path = System.IO.Path.Combine(System.IO.Path.GetTempPath(), Guid.NewGuid() + ".png");
			using (Bitmap picture = new Bitmap(8, 8))
			{
				picture.Save(path, System.Drawing.Imaging.ImageFormat.Png);
			}
			try
			{
				string[] items = StoredGalleryAfter("ImageGallery", delegate
				{
					// The editor is placed on a shown form before its check box and alias box are
					// set. With "store in gallery" checked, SaveRegistryInformation must add an
					// entry of the form path;alias.
					using (Form form = new Form())
					using (NImageFillStyleEditorUC editor = new NImageFillStyleEditorUC())
					{
						editor.Style = new NImageFillStyle(path);
						form.Controls.Add(editor);
						form.Show();
						((CheckBox)editor.Controls.Find("StoreInGalleryCheckBox", true)[0]).Checked = true;
						editor.Controls.Find("AliasTextBox", true)[0].Text = "Sun";
						editor.SaveRegistryInformation();
					}
				});

				// Contains rather than Equal, because the gallery may also hold other entries.
				Assert.Contains(path + ";Sun", items);
			}
			finally
			{
				System.IO.File.Delete(path);
			}
		}

		[Fact]
		public void ImageFormatEditorTakesAJpegWithItsQuality()
		{
			NJpegImageFormat jpeg = new NJpegImageFormat();
			jpeg.Quality = 70;
			using (NImageFormatEditorUC editor = new NImageFormatEditorUC())
			{
				editor.Style = jpeg;

				// The JPEG format must come back with its quality of 70.
				Assert.Equal(70, Assert.IsType<NJpegImageFormat>(editor.Style).Quality);
			}
		}

		[Fact]
		public void EditorToolbarIconsCanBeSeen()
		{
			string[] names = { "New", "Edit", "Delete", "ZoomIn", "ZoomOut", "UpArrow", "DownArrow", "BlurFilter", "GlowFilter", "LightFilter", "BevelAndEmbossFilter" };
			// Each name maps to the resource "Framework.<name>.ico" at 16 x 16. All eleven must
			// load, and the first must have an opaque centre pixel that differs from its corner.
			ImageList icons = NImageProvider.CreateImageList(names.Select(n => "Framework." + n + ".ico").ToArray(), new Size(16, 16));

			Assert.Equal(names.Length, icons.Images.Count);
			Bitmap icon = (Bitmap)icons.Images[0];
			Assert.Equal(255, icon.GetPixel(8, 8).A);
			Assert.NotEqual(icon.GetPixel(0, 0).ToArgb(), icon.GetPixel(8, 8).ToArgb());
			using (FilterCollectionForm form = new FilterCollectionForm())
			{
				// The collection form's toolbar image list must hold exactly two images.
				Assert.Equal(2, ((ToolBar)form.Controls.Find("ToolBar", true)[0]).ImageList.Images.Count);
			}
		}

		// A control that sets the blur size it holds into the edited filter.
		class BlurSizeControl : NUserControlBase
		{
			/// <summary>
			/// Casts without a check, so only an NBlurImageFilter can be edited. It always sets a
			/// size of 5 px.
			/// </summary>
			public override void UpdateObject(ref object obj)
			{
				((NBlurImageFilter)obj).Size = new NLength(5, NGraphicsUnit.Pixel);
			}
		}

		[Fact]
		public void ObjectFormWritesTheExplicitControlsEditsBack()
		{
			using (NObjectForm form = new NObjectForm(true, new BlurSizeControl()))
			{
				form.m_ObjectIn = new NBlurImageFilter();
				// Loads m_ObjectIn, then builds m_ObjectOut. The explicit control's UpdateObject
				// must have been applied to the output, giving it a size of 5 px.
				form.UpdateFromInObject();
				form.UpdateOutObject();

				Assert.Equal(new NLength(5, NGraphicsUnit.Pixel), Assert.IsType<NBlurImageFilter>(form.m_ObjectOut).Size);
			}
		}

		[Fact]
		public void ObjectFormReturnsAnEditedClone()
		{
			NBlurImageFilter blur = new NBlurImageFilter();
			using (OkObjectForm form = new OkObjectForm())
			{
				form.m_ObjectIn = blur;

				// OnShown confirms the dialog, so ShowDialog returns OK. The output must be a new
				// blur filter, not the input instance.
				Assert.Equal(DialogResult.OK, form.ShowDialog());
				Assert.IsType<NBlurImageFilter>(form.m_ObjectOut);
				Assert.NotSame(blur, form.m_ObjectOut);
			}
		}
	}
}
