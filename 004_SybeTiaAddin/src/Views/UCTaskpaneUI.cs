/*
 * A Windows Forms user control that hosts the add-in's WPF interface in a docked ElementHost and
 * steers Enter and Tab into it. The constructor creates the host, and Load sets the host's child
 * from MCContext.APPINSTANCE, so the add-in must already be constructed. Key handling has three
 * parts: PreviewKeyDown marks Enter and Tab as input keys, ProcessCmdKey moves focus to the WPF
 * child for them, and KeyDown re-raises Windows Forms key presses as WPF KeyDown events on the
 * child.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using SybeTia.CCLib;
using SybeTia.UserInterface;
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Windows;
using Keyboard = System.Windows.Input.Keyboard;

namespace SybeTia.Addin.Views
{
    [Guid("14A30473-549A-4D36-9C27-0C35293DD471")]
    public partial class UCTaskpaneUI : UserControl
    {
        private System.Windows.Forms.Integration.ElementHost elementHost;
        private WpfInterface WpfInstance;
        private System.ComponentModel.IContainer components = null;

        public UCTaskpaneUI()
        {
            // Bu çağrı, tasarımcı için gereklidir.
            InitializeComponent();
            this.Visible = true;
            this.Enabled = true;

            #region System.Windows.Forms.Integration.ElementHost Component

            elementHost = new System.Windows.Forms.Integration.ElementHost();
            elementHost.TabStop = true;

            elementHost.Enabled = true;
            elementHost.Visible = true;
            elementHost.Dock = DockStyle.Fill;

            this.Controls.Add(elementHost);

            #endregion
        }

        private void UCTaskpaneUI_Load(object sender, EventArgs e)
        {
            // Hosts the interface of the running add-in once the control is shown.
            WpfInstance = MCContext.APPINSTANCE?.USERINTERFACE?.GetUIElement() as WpfInterface;
            elementHost.Child = WpfInstance;
        }

        private void elementHost_PreviewKeyDown(object sender, PreviewKeyDownEventArgs e)
        {
            if (e.KeyCode == Keys.Enter || e.KeyCode == Keys.Tab) e.IsInputKey = true;
        }

        /// <summary>
        /// Converts the Windows Forms key code to a WPF Key through KeyInterop. The event is built
        /// with the child's presentation source and a timestamp of 0, then raised directly on the
        /// child as Keyboard.KeyDownEvent.
        /// </summary>
        private void UCTaskpaneUI_KeyDown(object sender, KeyEventArgs e)
        {
            //#1
            UIElement m_element = elementHost.Child;
            //#2
            System.Windows.Input.KeyEventArgs eventArgs = new System.Windows.Input.KeyEventArgs(
                Keyboard.PrimaryDevice,
                PresentationSource.FromVisual(elementHost.Child),
                0,
                System.Windows.Input.KeyInterop.KeyFromVirtualKey((int)e.KeyCode));
            eventArgs.RoutedEvent = Keyboard.KeyDownEvent;
            //#3
            m_element.RaiseEvent(eventArgs);
        }

        /// <summary>
        /// keyData carries modifiers, so only plain Enter or Tab match. Those keys are consumed,
        /// and focus moves to the WPF child; Shift+Tab and every other key fall through to the
        /// default processing.
        /// </summary>
        protected override bool ProcessCmdKey(ref System.Windows.Forms.Message msg, System.Windows.Forms.Keys keyData)
        {
            if (keyData == Keys.Enter || keyData == Keys.Tab)
            {
                elementHost.Child.Focus();
                return true;
            }

            return base.ProcessCmdKey(ref msg, keyData);
        }

        private void textBox1_TextChanged(object sender, EventArgs e)
        {

        }

        private void UCTaskpaneUI_PreviewKeyDown(object sender, PreviewKeyDownEventArgs e)
        {
            if (e.KeyCode == Keys.Enter || e.KeyCode == Keys.Tab) e.IsInputKey = true;
        }

        private void UCTaskpaneUI_KeyPress(object sender, KeyPressEventArgs e)
        {
        }

        private void UCTaskpaneUI_KeyUp(object sender, KeyEventArgs e)
        {
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Scales by DPI from a 96 DPI design base and sizes itself automatically.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // UCTaskpaneUI
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.AutoSize = true;
            this.Name = "UCTaskpaneUI";
            this.Size = new System.Drawing.Size(437, 545);
            this.Load += new System.EventHandler(this.UCTaskpaneUI_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.UCTaskpaneUI_KeyDown);
            this.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.UCTaskpaneUI_KeyPress);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.UCTaskpaneUI_KeyUp);
            this.PreviewKeyDown += new System.Windows.Forms.PreviewKeyDownEventHandler(this.UCTaskpaneUI_PreviewKeyDown);
            this.ResumeLayout(false);
        }
    }
}
