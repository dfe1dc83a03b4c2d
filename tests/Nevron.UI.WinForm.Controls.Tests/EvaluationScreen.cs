using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Nevron.UI.WinForm.Controls;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Nevron.UI.WinForm.Controls.Tests
{
	/// <summary>
	/// Creates the process's first renderer, which shows the evaluation screen modally, and closes the screen
	/// with a timer, keeping the texts of every evaluation screen seen while a control is created.
	/// </summary>
	public class EvaluationScreen
	{
		public EvaluationScreen()
		{
			Create(() => new NButton());
		}

		/// <summary>
		/// Runs create with a timer that closes any evaluation screen and records it.
		/// </summary>
		public T Create<T>(Func<T> create)
		{
			using (Timer closer = new Timer())
			{
				closer.Interval = 100;
				closer.Tick += delegate
				{
					foreach (Form f in Application.OpenForms)
					{
						if (f.GetType().Name != "NNagScreen")
							continue;
						Seen.Add(f.Text + " | " + f.Controls.Find("m_InformationLabel", false)[0].Text);
						f.Close();
						return;
					}
				};
				closer.Start();
				return create();
			}
		}

		public readonly List<string> Seen = new List<string>();
	}

	[CollectionDefinition("UI")]
	public class UICollection : ICollectionFixture<EvaluationScreen>
	{
	}

	[Collection("UI")]
	public class LicenceTests
	{
		public LicenceTests(EvaluationScreen screen)
		{
			m_Screen = screen;
		}

		[Fact]
		public void EvaluationScreenIsShownOncePerProcess()
		{
			m_Screen.Create(() => new NProgressBar());
			m_Screen.Create(() => new NButton());

			Assert.Equal(new[] { "Nevron User Interface Evaluation Mode | You are using an evaluation version of Nevron UI for .NET" }, m_Screen.Seen);
		}

		[Fact]
		public void ComponentLicenceIsRefused()
		{
			Assert.False(LicenseManager.IsValid(typeof(NButton)));
			Assert.Throws<LicenseException>(() => LicenseManager.Validate(typeof(NWaitingBar)));
		}

		readonly EvaluationScreen m_Screen;
	}
}
