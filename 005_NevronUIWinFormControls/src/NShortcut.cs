using System;
using System.Windows.Forms;
using System.Collections;
using System.Text;
using System.ComponentModel;
using System.Drawing.Design;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// This structure defines a shortcut by combining a keyboard keyboard and a multiple keys for modification 
	/// </summary>
	[Serializable]
	[Editor(typeof(NShortcutVisualEditor), typeof(UITypeEditor))]
	public class NShortcut : INPropertyPageProvider, ICloneable
	{
		#region Constructors
		/// <summary>
		/// Initializes a new instance of the <see cref="NShortcut"/> class.
		/// </summary>
		/// <param name="key">The key.</param>
		/// <param name="modifiers">The modifiers.</param>
		public NShortcut(Keys key, Keys modifiers)
		{
			m_Key = key;
			m_Modifier = modifiers;
		}
		/// <summary>
		/// Initializes a new instance of the <see cref="NShortcut"/> class.
		/// </summary>
		public NShortcut()
		{
			m_Key = 0;
			m_Modifier = 0;
		}
		/// <summary>
		/// Maps keys to display text. Keys missing from the table fall back to the enum name, so D5
		/// shows "5" while F5 shows "F5". SortedList.Add throws on a duplicate key, so each Keys
		/// value may appear only once here.
		/// </summary>
		static NShortcut()
		{
			m_Keys.Add(Keys.NumPad0, "Num 0");
			m_Keys.Add(Keys.NumPad1, "Num 1");
			m_Keys.Add(Keys.NumPad2, "Num 2");
			m_Keys.Add(Keys.NumPad3, "Num 3");
			m_Keys.Add(Keys.NumPad4, "Num 4");
			m_Keys.Add(Keys.NumPad5, "Num 5");
			m_Keys.Add(Keys.NumPad6, "Num 6");
			m_Keys.Add(Keys.NumPad7, "Num 7");
			m_Keys.Add(Keys.NumPad8, "Num 8");
			m_Keys.Add(Keys.NumPad9, "Num 9");
			m_Keys.Add(Keys.D0, "0");
			m_Keys.Add(Keys.D1, "1");
			m_Keys.Add(Keys.D2, "2");
			m_Keys.Add(Keys.D3, "3");
			m_Keys.Add(Keys.D4, "4");
			m_Keys.Add(Keys.D5, "5");
			m_Keys.Add(Keys.D6, "6");
			m_Keys.Add(Keys.D7, "7");
			m_Keys.Add(Keys.D8, "8");
			m_Keys.Add(Keys.D9, "9");
			m_Keys.Add(Keys.PageUp, "PageUp");
			m_Keys.Add(Keys.PageDown, "PageDown");
			m_Keys.Add(Keys.OemPipe, "\\");
			m_Keys.Add(Keys.OemBackslash, "\\");
			m_Keys.Add(Keys.OemQuotes, "\"");
			m_Keys.Add(Keys.OemQuestion, "?");
			m_Keys.Add(Keys.OemSemicolon, ";");
			m_Keys.Add(Keys.Oemtilde, "`");
			m_Keys.Add(Keys.Oemplus, "=");
			m_Keys.Add(Keys.OemMinus, "-");
			m_Keys.Add(Keys.OemOpenBrackets, "{");
			m_Keys.Add(Keys.OemCloseBrackets, "}");
			m_Keys.Add(Keys.OemPeriod, ".");
			m_Keys.Add(Keys.Oemcomma, ",");
			m_Keys.Add(Keys.Cancel, "Pause");
			m_Keys.Add(Keys.PrintScreen, "PrintScreen");
			m_Keys.Add(Keys.Multiply, "*");
			m_Keys.Add(Keys.Subtract, "Num -");
			m_Keys.Add(Keys.Add, "Num +");
		}
		#endregion

		#region Overriden methods
		public override string ToString()
		{
			// Only Key is checked, so a shortcut with modifiers but no key still prints "None".
			// Modifiers always appear in the order Ctrl, Shift, Alt: S with Control|Shift gives
			// "Ctrl+Shift+S".
			if (m_Key == 0)
				return "None";

			StringBuilder keys = new StringBuilder(20);

			if ((m_Modifier & Keys.Control) != 0)
				keys.Append("Ctrl+");

			if ((m_Modifier & Keys.Shift) != 0)
				keys.Append("Shift+");

			if ((m_Modifier & Keys.Alt) != 0)
				keys.Append("Alt+");

			keys.Append(ToString(m_Key));

			return keys.ToString();
		}
		#endregion

		#region Public members
		public bool IsEmpty()
		{
			// Both parts must be zero, unlike ToString, which looks only at Key.
			return (m_Key == 0 && m_Modifier == 0);
		}

		public static string ToString(Keys key)
		{
			// The non-generic SortedList indexer returns null for a missing key instead of
			// throwing, which triggers the fallback below.
			string sKey = (string)m_Keys[key];

			if (sKey == null)
				sKey = key.ToString();

			return sKey;
		}
		#endregion

		#region Overridables
		/// <summary>
		/// Determines whether the specified <see cref="T:System.Object"/> is equal to the current <see cref="T:System.Object"/>.
		/// </summary>
		/// <param name="obj">The <see cref="T:System.Object"/> to compare with the current <see cref="T:System.Object"/>.</param>
		/// <returns>
		/// true if the specified <see cref="T:System.Object"/> is equal to the current <see cref="T:System.Object"/>; otherwise, false.
		/// </returns>
		public override bool Equals(object obj)
		{
			if (!(obj is NShortcut))
				return false;

			NShortcut target = obj as NShortcut;

			return (target.m_Key == m_Key && target.m_Modifier == m_Modifier);
		}

		public override int GetHashCode()
		{
			// Equal shortcuts must hash alike.
			return (int)m_Key ^ (int)m_Modifier;
		}
		#endregion

		#region Implementation ICloneable
		/// <summary>
		/// Implementation of ICloneable
		/// </summary>
		/// <returns>The clone of the current shortcut.</returns>
		public object Clone()
		{
			// Keys is a value type, so the clone shares no state with this instance.
			return new NShortcut(m_Key, m_Modifier);
		}
		#endregion

		#region Properties
		[Browsable( false )]
		public NPropertyPage PropertyPage
		{
			get
			{
				// Each read builds a new page bound to this shortcut.
				NShortcutPropertyPage page = new NShortcutPropertyPage(this);

				return page;
			}
		}

		/// <summary>
		/// Gets or sets the key corresponding to this shortcut.
		/// </summary>
		[NRunTimeBrowsable(true), DefaultValue(Keys.None)]
		public Keys Key
		{
			get
			{
				return m_Key;
			}
			set
			{
				m_Key = value;
			}
		}
		/// <summary>
		/// Gets or sets the modifiers that should be used with <see cref="Key"/> to activate this shortcut.
		/// </summary>
		[NRunTimeBrowsable(true), DefaultValue(Keys.None)]
		public Keys Modifiers
		{
			get
			{
				return m_Modifier;
			}
			set
			{
				m_Modifier = value;
			}
		}
		/// <summary>
		/// Gets the empty (none) shortcut.
		/// </summary>
		public static NShortcut None
		{
			get
			{
				// A new instance is returned on each call, so changing it affects no other caller.
				// Test with Equals or IsEmpty, not by reference.
				return new NShortcut(0, 0);
			}
		}
		#endregion

		#region Methods
		/// <summary>
		/// Returns true if the key event arguments match this shortcuts properties.
		/// </summary>
		/// <param name="e">KeyEventArgs instance to check.</param>
		/// <returns>True if the key event arguments match this shortcuts properties.
		/// False if this is empty shortcut.</returns>
		public bool Match(KeyEventArgs e)
		{
			// Modifiers must match exactly, so a Ctrl+Shift+S event does not match a Ctrl+S
			// shortcut.
			return (e.Modifiers == m_Modifier && e.KeyCode == m_Key);
		}
		#endregion

		#region Fields
		internal Keys m_Key;
		internal Keys m_Modifier;

		/// <summary>
		/// Static, so it is shared by all instances and filled once by the static constructor.
		/// </summary>
		[NonSerialized]
		internal static SortedList m_Keys = new SortedList(40);
		#endregion
	}
}
