/*
 * A context menu for choosing a color. Its first command hosts a color pane; picking a color there
 * stores it, closes the menu and raises this menu's ColorChanged. Its second command opens a color
 * dialog, and an OK result goes through the Color property. Show loads the current color into the
 * pane before the base class shows the window and enters the menu loop.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing.Drawing2D;
using System.Security.Permissions;

namespace Nevron.UI.WinForm.Controls
{
    [ToolboxItem(false)]
    internal class NColorMenu : NNestedContextMenu
    {
        #region Constructors

        internal NColorMenu() : base()
        {
            m_Color = Color.Transparent;

            m_AllowShadow = true;

            // The pane must stay at index 0, because Show casts m_Commands[0] to ColorCommand.
            ColorCommand colors = new ColorCommand();
            ((NColorPane)colors.m_Control).ColorChanged += new EventHandler(OnColorClick);
            m_Commands.Add(colors);

            NCommand more = new NCommand();
            more.Click += new CommandEventHandler(OnMoreColorClick);
            more.m_Properties.m_sText = "&More Colors...";
            more.m_Properties.m_bBeginGroup = true;
            // With auto-close off, OnCommandClick does not exit the loop, so the menu stays open
            // while the dialog runs.
            more.m_Properties.m_bAutoClose = false;
            m_Commands.Add(more);

        }
        #endregion
        #region Fields
        static readonly object EVENT_COLORCHANGED = new object();
        internal System.Drawing.Color m_Color; 
        internal Color m_OldColor;
        #endregion

        #region Events
        #region ColorChanged
        public event EventHandler ColorChanged 
        {
            add
            {
                Events.AddHandler(EVENT_COLORCHANGED, value);
            }
            remove
            {
                Events.RemoveHandler(EVENT_COLORCHANGED, value);
            }
        }
        #endregion

        #endregion

        #region Methods
        public override void Show(Point pt) 
        {
            ColorCommand cc = m_Commands[0] as ColorCommand;
            NColorPane cp = cc.m_Control as NColorPane;
            cp.SetColor(this.m_Color);
            m_OldColor = this.m_Color; 
            base.Show(pt);
        }
        #endregion

        #region Protected

        #region Events
        protected internal void OnColorChanged() 
        {
            EventHandler eh = Events[EVENT_COLORCHANGED] as EventHandler;
            if(eh != null)
                eh(this, EventArgs.Empty);
        }
        #endregion
        #endregion

        #region Properties
        #region Color
        public System.Drawing.Color Color 
        {
            get 
            {
                return m_Color;
            }
            set 
            {
                // An equal color returns early, so setting the same value raises no event.
                if(NColorHelper.AreEqual(m_Color, value, true))
                    return;
                m_Color = value;
                OnColorChanged();
            }
        }
        #endregion

        #endregion
        #region Handlers

        private void OnColorClick(object sender, EventArgs e) 
        {
            NColorPane pane = sender as NColorPane;
            // The field is assigned directly, skipping the setter's equality check, so picking the
            // current color again still raises ColorChanged.
            m_Color = pane.m_Color;
            // The loop ends before the event is raised, so handlers run with the menu already
            // hidden.
            ExitLoop();
            OnColorChanged();
        }
        private void OnMoreColorClick(object sender, CommandEventArgs e) 
        {
            NColorDialog cd = new NColorDialog(m_Color);
            NUIManager.ApplyPalette(cd, m_Renderer.m_Palette);
            DialogResult res = cd.ShowDialog();

            // Cancel leaves the color unchanged; OK goes through the setter, so an unchanged color
            // raises nothing.
            if(res == DialogResult.OK)
                this.Color = cd.Color;
        }
        #endregion
    }
}
