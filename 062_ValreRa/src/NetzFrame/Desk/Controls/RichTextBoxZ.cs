/*
 * A rich text box that can encrypt and decrypt its Text on the way out and in, opens clicked links
 * of a few schemes, and supports case-insensitive search. Search fills a queue with every match
 * offset and selects the first match. SearchNext and SearchPrevious rotate that queue so its back
 * element is always the selected match, which is also kept in mIx. mCurrCount tracks that match's
 * 1-based ordinal for display. Search must run before stepping, and with no matches both step
 * methods do nothing.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

using ValreRa.NetzFrame.Extensions;
using ValreRa.NetzFrame.Syztem;

namespace ValreRa.NetzFrame.Desk.Controls
{

    public class RichTextBoxZ : RichTextBox, IKey, IText, ILines
    {
        private uint mId;
        private string mGuid = "";
        private bool mCrypt;
        /// <summary>
        /// Offset of the currently selected match; QvalPre looks it up to find the one before it.
        /// </summary>
        private Int32 mIx;
        /// <summary>
        /// 1-based ordinal of the selected match, or 0 after a search with no hits.
        /// </summary>
        private int mCurrCount = 1;
        private Int32 mWhatLength;
        private bool mMapped;
        /// <summary>
        /// Match offsets in ascending order, rotated so the currently selected one sits at the
        /// back.
        /// </summary>
        private readonly Queue<int> mIq = new Queue<int>();
        private System.ComponentModel.IContainer components = null;

        public RichTextBoxZ()
        {
            InitializeComponent();
            // Replaces the field's initial value after designer setup; a containing control's
            // designer can assign its own value afterwards.
            mGuid = "349924da";
            LinkClicked += RichTextBoxZLinkClicked;
        }

        private static void RichTextBoxZLinkClicked(object sender, LinkClickedEventArgs e)
        {
            Uri uri;
            // Only absolute URIs with http, https, mailto or ftp schemes are passed on to be
            // opened; relative text and any other scheme are ignored.
            if (!Uri.TryCreate(e.LinkText, UriKind.Absolute, out uri)) return;
            if (uri.Scheme != Uri.UriSchemeHttp && uri.Scheme != Uri.UriSchemeHttps &&
                uri.Scheme != Uri.UriSchemeMailto && uri.Scheme != Uri.UriSchemeFtp) return;
            System.Diagnostics.Process.Start(uri.AbsoluteUri);
        }

        public bool Crypt
        {
            get => mCrypt;
            set => mCrypt = value;
        }

        public new string Text
        {
            // With Crypt set, the trimmed visible text is returned encrypted and the setter
            // expects encrypted input, so a value read out and written back round-trips.
            get => mCrypt ? ValreRa.NetzFrame.Security.Encryption.AlgorithmForText.Encrypt(base.Text.Trim(), null) : base.Text.Trim();
            // After any decryption, each "*%#replace#%*" token is turned back into an apostrophe
            // before display.
            set => base.Text = (mCrypt ? ValreRa.NetzFrame.Security.Encryption.AlgorithmForText.Decrypt(value, null) : value).Replace("*%#replace#%*", "'");
        }

        public uint Id
        {
            get => mId;
            set => mId = value;
        }

        /// <summary>
        /// With the default Tag from InitializeComponent, a box named "r" with Id 3 gives
        /// "r3RichTextBoxZ".
        /// </summary>
        public string Key => this.Name + mId + (this.Tag == null ? "" : this.Tag.ToString());

        public string Guid
        {
            get => mGuid;
            set => mGuid = value;
        }

        public bool Mapped { get => mMapped;
            set => mMapped = value; }


        public void Search(string what, out int count)
        {
            mIq.Clear();
            // Both strings are lowercased and each scan restarts one character past the last hit,
            // so overlapping matches count: "aa" in "aaa" yields offsets 0 and 1.
            if (what != "")
                for (int pos = base.Text.ToLower().IndexOf(what.ToLower(), 0, StringComparison.Ordinal);
                    pos > -1;
                    pos = base.Text.ToLower().IndexOf(what.ToLower(), pos + 1, StringComparison.Ordinal))
                {
                    mIq.Enqueue(pos);
                }
            // QvalNext selects the first match and moves it to the back of the queue.
            if (mIq.Count > 0) Select(QvalNext(), what.Length);
            else Select(0, 0);

            count = mIq.Count;
            // Kept so the stepping methods select the same length as the search term.
            mWhatLength = what.Length;
            mCurrCount = count > 0 ? 1 : 0;
        }

        public int CurrCount => mCurrCount;

        public void SearchNext()
        {
            if (!(mIq.Count > 0)) return;
            Select(QvalNext(), mWhatLength);
            // With matches at 3, 10 and 20, Search leaves the queue as [10,20,3] with 3 selected.
            // Successive calls select 10, 20, then 3 again, and the ordinal goes 2, 3, then wraps
            // to 1.
            if (mCurrCount < mIq.Count) mCurrCount++;
            else mCurrCount = 1;

        }

        public void SearchPrevious()
        {
            if (!(mIq.Count > 0)) return;
            Select(QvalPre(), mWhatLength);
            // Rotating Count−1 times moves the back element to the front. This restores the state
            // QvalNext would have left for the newly selected match: from [20,3,10] with 10
            // selected, QvalPre picks 3 and the queue becomes [10,20,3].
            for (int i = 1; i < mIq.Count; i++) mIq.Enqueue(mIq.Dequeue());
            if (mCurrCount > 1) mCurrCount--;
            else mCurrCount = mIq.Count;

        }

        private int QvalNext()
        {
            mIx = mIq.Dequeue();
            mIq.Enqueue(mIx);
            return mIx;
        }

        /// <summary>
        /// Returns the element before mIx in queue order, wrapping from the first to the last, and
        /// -1 if mIx is not in the queue.
        /// </summary>
        private int QvalPre()
        {
            int[] val = new int[mIq.Count];
            mIq.CopyTo(val, 0);
            for (int index = 0; index < val.Length; index++)
            {
                if (index > 0)
                {
                    if (val[index] == mIx)
                    {
                        mIx = val[index - 1];
                        return (mIx);
                    }
                }
                else
                {
                    if (val[index] == mIx)
                    {
                        mIx = val[val.Length - 1];
                        return (mIx);
                    }
                }
            }
            return (-1);
        }

        #region " Win Form Designer : Dispose, InitializeComponent "

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
#pragma warning disable CC0068 // Unused parameter
        protected override void Dispose(bool disposing)
#pragma warning restore CC0068 // Unused parameter
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
#pragma warning disable CC0068 // Unused parameter
        private void InitializeComponent()
#pragma warning restore CC0068 // Unused parameter
        {
            SuspendLayout();
            Font = new Font("Arial", 11.25F, System.Drawing.FontStyle.Regular, GraphicsUnit.Point, 0);
            HideSelection = false;
            Tag = "RichTextBoxZ";
            ResumeLayout(false);
        }

        string IName.Name
        {
            get => this.Name;
            set => this.Name = value;
        }

        object ITag.Tag
        {
            get => this.Tag;
            set => this.Tag = value;
        }

        string[] ILines.Lines
        {
            get => this.Lines;
            set => this.Lines = value;
        }

        #endregion

    }
}
