/*
 * The MDI parent window of the desk. The constructor stores the instance in a static field, which
 * Me<T> casts for callers, and hands the instance to Store.Open. Child windows must be MdIclient
 * forms and are attached through ShowChildForm. With showOnce set, ShowChildForm brings an open
 * child of the same Name to the front instead of showing the new one. It also marshals the
 * parenting and Show calls onto the owning threads when needed. The explicit IFrame members build
 * logon and message windows on top of this. AddWindowsMenu adds a Window menu with cascade and
 * tile commands and can move Help to the end.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ValreRa.NetzFrame.Desk.Controls;
using ValreRa.NetzFrame.Syztem;
using IControl = ValreRa.NetzFrame.Desk.Controls.IControl;

namespace ValreRa.NetzFrame.Desk
{
    [Serializable]
    public class MdIframe : FormZ, IFrame, IControl, IKey, IId, IName, ITag, IClosing
    {
        #region Fields (1)

        /// <summary>
        /// Assigned on every construction, so with more than one frame it refers to the last one
        /// built.
        /// </summary>
        private static MdIframe mMe;

        #endregion Fields

        #region Constructors (1)

        // All singleton extenders should enforce a nonpublic constructor.
        protected MdIframe() {
            InitializeComponent();
            mMe = this;
            // mMe is already assigned here, so Me<T> works while Store.Open runs.
            Store.Open(this);
        }

        /// <summary>
        /// FormZ calls this on the first activation; the frame needs nothing more then.
        /// </summary>
        protected override void ImLoaded()
        {
        }

        /// <summary>
        /// True once the frame has begun to close, so the store's worker threads leave it alone.
        /// </summary>
        public bool IsClosing { get; private set; }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            base.OnFormClosing(e);
            // This is read after base.OnFormClosing has raised the FormClosing handlers. A handler
            // that sets Cancel therefore leaves IsClosing false.
            IsClosing = !e.Cancel;
        }

        #endregion Constructors 

        #region IFrame Members (7)

        void IFrame.ShowChildForm(Form form, bool showOnce)
        {
            // The cast throws InvalidCastException when a non-null form is not an MdIclient.
            ShowChildForm((MdIclient)form, showOnce);
        }
        /// <summary>
        /// Show a form.
        /// </summary>
        /// <param name="form"></param>
        /// <param name="caption"></param>
        /// <param name="showOnce"></param>
        void IFrame.ShowChildForm(Form form, string caption, bool showOnce)  // from IFrame
        {
            form.Text = caption;
            ShowChildForm((MdIclient)form, showOnce); 
        }
        /// <param name="caption"></param>
        /// <param name="message"></param>
        void IFrame.ShowDbLogonForm(string caption, string message)
        {
            DbLogon form = new DbLogon() { Text = caption, Message = message };
            // showOnce is true. If a child with the same Name is already open, that one is brought
            // to the front and the new caption and message are not shown.
            ShowChildForm(form, true);
        }
        /// <param name="caption"></param>
        /// <param name="message"></param>
        void IFrame.ShowAdminLogonForm(out Form sender, string caption, string message)
        {
            // When an open logon of the same name is shown instead, that open window is handed out.
            AdminLogon form = new AdminLogon();
            // The new form keeps the designer Name "AdminLogon". If such a child is open, sender
            // is that window. The fresh form is still set up, but ShowChildForm only brings the
            // old one to the front.
            sender = Contains(form.Name) ?? form;
            form.Text = caption;
            form.Message = message;
            ShowChildForm(form, true);
        }
        /// <summary>
        ///  Active MDI ChildForm
        /// </summary>
        Form IFrame.ActiveMdiChild { get { return ActiveMdiChild; } }

        /// <summary>
        /// Shows a message form.
        /// </summary>
        /// <param name="caption"></param>
        /// <param name="message"></param>
        /// <param name="iCon"></param>
        void IFrame.ShowMesageForm(string caption, string message, System.Drawing.Icon iCon)
        {
            Message form = new Message(caption, message, iCon);
            // showOnce is false, so each call opens another message window even if one with the
            // same Name is open.
            ShowChildForm(form, false);
        }
        /// <param name="caption"></param>
        /// <param name="message"></param>
        /// <param name="iCon"></param>
        void IFrame.ShowMesageForm(string caption, string message, byte iCon)
        {
            Icon icon;
            // Values 1 to 4 select a bundled icon. Any other value, including 0, throws before a
            // window is created.
            switch (iCon)
            {
            case (1):
                icon = Desk.Properties.Resources._1;
                break;
            case (2):
                icon = Desk.Properties.Resources._2;
                break;
            case (3):
                icon = Desk.Properties.Resources._3;
                break;
            case (4):
                icon = Desk.Properties.Resources._4;
                break;
            default:
                throw new Exceptions.AppException("IFrame.ShowMesageForm(string Caption, string Message, byte iCon) switch value error.");
            }
            Message form = new Message(caption, message, icon);
            ShowChildForm(form, false);
        }

        /// <summary>
        /// Gets a value indicating whether this form is a Multiple Document Interface (MDI) parent
        /// form.
        /// </summary>
        /// <value>
        /// true if this form is a MDI parent; otherwise, false.
        /// </value>
        bool IFrame.IsMdiContainer { get { return this.IsMdiContainer; } }
        /// <summary>
        /// Forwards to the form's own FormClosing event, so IFrame subscribers run inside
        /// base.OnFormClosing in OnFormClosing above.
        /// </summary>
        event FormClosingEventHandler IFrame.FormClosing
        {
            add { FormClosing += value; }
            remove { FormClosing -= value; }
        } public T Me<T>() { return (T)(object)mMe; }

        #endregion
        #region Methods (5)

        // Protected Methods (5) 

        protected void AddWindowsMenu(bool showHelpLast)
        {
            // Without a MainMenuStrip nothing is added and showHelpLast has no effect.
            if (MainMenuStrip != null)
            {
                ToolStripMenuItem mnuWindow = new ToolStripMenuItem("&Window");
                ToolStripMenuItem mnuCascade = new ToolStripMenuItem("&Cascade");
                mnuCascade.Click += (sender, e) => this.LayoutMdi(MdiLayout.Cascade); mnuWindow.DropDownItems.Add(mnuCascade);
                ToolStripMenuItem mnuTileHorizontal = new ToolStripMenuItem("Tile &Horizontal");
                mnuTileHorizontal.Click += (sender, e) => this.LayoutMdi(MdiLayout.TileHorizontal); mnuWindow.DropDownItems.Add(mnuTileHorizontal);
                ToolStripMenuItem mnuTileVertical = new ToolStripMenuItem("Tile &Vertical");
                mnuWindow.DropDownItems.Add(mnuTileVertical);
                mnuTileVertical.Click += (sender, e) => this.LayoutMdi(MdiLayout.TileVertical);
                // As the MdiWindowListItem, the Window item gets one entry for each open MDI
                // child, listed under it by Windows Forms.
                MainMenuStrip.MdiWindowListItem = mnuWindow;
                MainMenuStrip.Items.Add(mnuWindow);
                // Help is moved only after Window has been appended, so Help ends up last.
                if (showHelpLast)
                    ShowHelpMenuLast();
            }
        }
        private void ShowHelpMenuLast()
        {
            // Every top-level item must be a ToolStripMenuItem, because the foreach casts each
            // one.
            foreach (ToolStripMenuItem mnuItem in this.MainMenuStrip.Items)
            {
                // Items whose text matches neither of the two resource strings are skipped.
                if (mnuItem.Text != MDIFrame.MdIframe_ShowHelpMenuLast__Help && mnuItem.Text != MDIFrame.MdIframe_ShowHelpMenuLast_Help)
                    continue;
                // Removing and re-adding the item moves it to the end. The break below is needed
                // because the collection has changed and the enumeration cannot continue.
                MainMenuStrip.Items.Remove(mnuItem); 
                MainMenuStrip.Items.Add(mnuItem);
                break;
            }
        }
        /// <summary>
        /// Hides Form.Close. With an active child, only that child closes. For example, with two
        /// children, the first call closes one and the frame closes only once no child is active.
        /// </summary>
        protected new void Close()
        {
            if (this.ActiveMdiChild != null)
                this.ActiveMdiChild.Close();
            else 
                base.Close();
        }
        protected void CloseAll()
        {
            // Asks each child once to close. A child that cancels its closing stays open.
            foreach (Form child in MdiChildren)
                child.Close();
        }

        /// <param name="form"></param>
        /// <param name="showOnce"></param>
        protected void ShowChildForm(MdIclient form, bool showOnce = false)
        {
            if (showOnce)
            {
                // The match is by Name only, and the first child in MdiChildren order wins.
                MdIclient frm = Contains(form.Name);
                if (frm != null)
                {
                    frm.BringToFront();
                    return;
                }
            }
            // MdiParent is set on the frame's thread. From another thread Invoke marshals the call
            // and blocks until it is done. The argument array supplies frame then child, in
            // parameter order.
            if (this.InvokeRequired && !this.IsDisposed) //Activate thru delegate
                Invoke(new MdiFrameDelegate1(MdiFrameMethod), new object[] { this, form });
            else
                form.MdiParent = this;
            // Show likewise runs on the thread that owns the child form.
            if (form.InvokeRequired && !form.IsDisposed) //Activate thru delegate
                form.Invoke(new MdiChildDelegate2(MdiChildMethod2), new object[] { form });
            else
                form.Show();
        }
        //****************************************
        /// <param name="mdiframe"></param>
        /// <param name="mdichild"></param>
        private static void MdiFrameMethod(ref Form mdiframe, ref Form mdichild) { mdichild.MdiParent = mdiframe; }
        /// <param name="mdichild"></param>
        private static void MdiChildMethod2(ref Form mdichild) { mdichild.Show(); }
        private delegate void MdiFrameDelegate1(ref Form mdiframe, ref Form mdichild);
        private delegate void MdiChildDelegate2(ref Form mdichild);
        #endregion Methods
        #region Private methods (2)

        // Private Methods (2) 

        private MdIclient Contains(string formName)
        {
            // Returns null when no child has the name. The cast throws if any MDI child is not an
            // MdIclient.
            return MdiChildren.Cast<MdIclient>().FirstOrDefault(item => item.Name == formName);
        }
        private List<MdIclient> Contains2(string formName)
        {
            // Like Contains, but returns every child with the name in MdiChildren order, or an
            // empty list when there is none.
            return MdiChildren.Cast<MdIclient>().Where(item => item.Name == formName).ToList();
        }

        #endregion Private methods 
        #region IControl Members

        /// <summary>
        /// These explicit IControl members forward to the form's own members.
        /// </summary>
        bool IControl.Focus() { return Focus(); }
        void IControl.Select() { base.Select(); }

        bool IControl.CausesValidation { get { return this.CausesValidation; } set { this.CausesValidation = value; } }

        #endregion
        #region 11.05.20  Source & Description
        Control.ControlCollection IControl.Controls { get { return base.Controls; } }
        Control IControl.Parent { get { return base.Parent; } }
        event EventHandler IControl.Validated { add { Validated += value; } remove { Validated -= value; } }
        #endregion
        #region IName Members

        string IName.Name { get { return this.Name; } set { this.Name = value; } }

        #endregion
        #region ITag Members

        object ITag.Tag { get { return Tag; } set { Tag = value; } }
        #endregion
        #region Controls (1)

        // Components (2) 

        private System.ComponentModel.IContainer components = null;
        #endregion Controls 
        #region Windows Form Designer generated code
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MdIframe));
            this.SuspendLayout();
            // 
            // MDIframe
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(284, 261);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.IsMdiContainer = true;
            this.Name = "MdIframe";
            this.Text = "MDIframe";
            this.ResumeLayout(false);
        }
        #endregion
    }
}
