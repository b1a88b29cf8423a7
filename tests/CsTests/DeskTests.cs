using System;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using ValreRa.LanraTra.Desk.Controls;
using ValreRa.NetzFrame.Desk;
using ValreRa.NetzFrame.Desk.Controls;
using ValreRa.Tests.Desk.Editors;
using Xunit;

namespace ValreRa.Tests.Desk.Editors
{
    /// <summary>A host's record editor: each field's Id is its column in the master grid.</summary>
    public class PersonEditor : DbControl
    {
        public readonly SearchRichTextBox IdField = new SearchRichTextBox { Id = 1, Tag = "@ID", Name = "idField", Dock = DockStyle.Top };
        public readonly SearchRichTextBox NameField = new SearchRichTextBox { Id = 2, Tag = "@Name", Name = "nameField", Dock = DockStyle.Top };

        public PersonEditor()
        {
            Controls.Add(NameField);
            Controls.Add(IdField);
            Tag = "dbo.People";
        }
    }
}

namespace ValreRa.Tests
{
    /// <summary>The desk's frame and a window of it, as a host program derives them.</summary>
    public class DeskFrame : MdIframe
    {
    }

    public class PeopleWindow : MdIclient
    {
        public readonly MasterDetail MasterDetail = new MasterDetail { Dock = DockStyle.Fill };

        public PeopleWindow()
        {
            Name = "People";
            Controls.Add(MasterDetail);
        }
    }

    public class DeskTests
    {
        private static T On<T>(Control control, Func<T> body) => (T)control.Invoke(body);

        private static void WaitFor(Func<bool> condition, int seconds)
        {
            var watch = Stopwatch.StartNew();
            while (!condition())
            {
                if (watch.Elapsed.TotalSeconds > seconds) throw new TimeoutException("Waited in vain.");
                Thread.Sleep(100);
            }
        }

        private static string Bar(Form form)
        {
            StatusBar.StatusBarPanelCollection panels = form.Controls.OfType<MessageBar>().Single().Panels;
            return panels.Count > 0 ? panels[0].Text : "";
        }

        /// <summary>
        /// HMan opens the host's frame with the store; the frame shows the store's message
        /// and log windows; the store cannot reach SQL Server here, so it asks for a logon in the
        /// frame, whose boxes keep the logon in the user's store file; a master/detail window
        /// searches its rows in memory and steps through the chosen ones; closing the frame closes
        /// the store, which clears the password when the options say so.
        /// </summary>
        [Fact]
        public void TheDeskFrameOpensThroughHManAndRunsItsWindows()
        {
            string drive = Path.Combine(Path.GetTempPath(), "ValreRa.Tests.Drive");
            System.Environment.SetEnvironmentVariable("SystemDrive", drive);
            DeskFrame frame = null;
            HMan.GetIFrameEvent += (out IFrame created) => created = frame = new DeskFrame();
            HMan.Start("Desk", "1.0");
            WaitFor(() => frame != null && frame.IsHandleCreated && On(frame, () => frame.Visible), 20);
            Assert.Equal("Desk1.0", Store.Name);
            IFrame face = frame;

            var message = On(frame, () => { face.ShowMesageForm("Database Error", "The procedure failed.", 4); return frame.MdiChildren.OfType<ValreRa.NetzFrame.Desk.Message>().Single(); });
            Assert.Equal("The procedure failed.", On(frame, () => message.Text));
            Assert.Equal("Database Error", On(frame, () => ((Form)message).Text));

            var log = On(frame, () => new Log("Log", "", null));
            On(frame, () => { face.ShowChildForm(log); return 0; });
            for (int i = 0; i <= 100; i++) Store.Log.Add("line " + i);
            string[] lines = On(frame, () => { Store.Log.Pop(); return log.Text.Split('\n'); });
            Assert.Equal(100, lines.Length);
            Assert.Equal("line 1", lines[0]);

            var people = On(frame, () => new PeopleWindow());
            On(frame, () => { face.ShowChildForm(people); return 0; });
            DataGridViewZ grid = On(frame, () =>
            {
                var rows = new DataTable();
                rows.Columns.Add("Id", typeof(long));
                rows.Columns.Add("Name");
                rows.Rows.Add(1L, "Ann");
                rows.Rows.Add(2L, "Bob");
                rows.Rows.Add(3L, "Annette");
                var found = people.MasterDetail.GetControll<Search>().GetControll<DataGridViewZ>();
                found.DataSource = rows;
                return found;
            });
            Search search = On(frame, () => people.MasterDetail.GetControll<Search>());
            On(frame, () => search.SetSearchDatabase = true);
            Assert.Equal("Pick stage selection.", On(frame, () => Bar(people)));
            On(frame, () =>
            {
                search.Controls.OfType<GroupBox>().Single().Controls.OfType<RadioButton>().Single(r => r.Text == "Memory").Checked = true;
                search.Text = "Ann";
                return 0;
            });
            Assert.Equal(2, On(frame, () => grid.Rows.Cast<DataGridViewRow>().Count(r => r.Cells[1].Style.BackColor == System.Drawing.Color.LawnGreen)));
            Assert.Equal("Data found in memory.", On(frame, () => Bar(people)));
            var editor = On(frame, () =>
            {
                grid.ClearSelection();
                grid.Rows[0].Selected = true;
                grid.Rows[1].Selected = true;
                return (PersonEditor)people.MasterDetail.AddDetail<PersonEditor>();
            });
            Assert.Equal(new long[] { 2, 1 }, On(frame, () => editor.DataIDs.ToArray()));
            Assert.Equal("Bob", On(frame, () => editor.NameField.Text));
            Assert.True(On(frame, () => editor.NameField.ReadOnly));
            Assert.Equal("Ann", On(frame, () => { editor.DataNext(); return editor.NameField.Text; }));
            Assert.Equal("Row 2 of 2.", On(frame, () => Bar(people)));
            Assert.Equal("No more rows for next.", On(frame, () => { editor.DataNext(); return Bar(people); }));

            foreach (string key in new[] { "boxedTextBox11Server", "boxedTextBox22Database", "boxedTextBox33UserName", "boxedTextBox44Password" })
                Store.Disk.Set("dblogonControl1", key, "");
            Store.Db.Reset();
            WaitFor(() => On(frame, () => frame.MdiChildren.Any(c => c is ValreRa.NetzFrame.Desk.DbLogon)), 60);
            Form logon = On(frame, () => frame.MdiChildren.Single(c => c is ValreRa.NetzFrame.Desk.DbLogon));
            WaitFor(() => On(frame, () => Bar(logon)) == "Login.", 20);
            // A disk control loaded after the logon's: the logon's boxes still keep to its section.
            On(frame, () => { var options = new Form { MdiParent = frame }; options.Controls.Add(new ValreRa.NetzFrame.Desk.Controls.DiskControl { Name = "Options1" }); options.Show(); return 0; });
            string database = "desk" + Guid.NewGuid().ToString("N");
            On(frame, () =>
            {
                var panel = logon.Controls.OfType<ValreRa.NetzFrame.Desk.Controls.DbLogon>().Single();
                foreach (var box in panel.Controls.OfType<GroupBox>().SelectMany(g => g.Controls.OfType<ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox>()))
                    box.Text = box.Caption == "Server" ? "127.0.0.1" : box.Caption == "Database" ? database : box.Caption == "User Name" ? "desk" : "secret";
                panel.ValidateChildren();
                // Leaving the logon reconnects (Store.Db.Reset); with no SQL Server here that ends in
                // a "Logon Required" box on a pool thread, so the test does not leave it.
                panel.CausesValidation = false;
                return 0;
            });
            Assert.Equal(database, Store.Disk.Get<string>("dblogonControl1", "boxedTextBox22Database"));
            Assert.NotEqual("secret", Store.Disk.Get<string>("dblogonControl1", "boxedTextBox44Password"));
            Assert.Equal("secret", Store.Disk.Get<string>("dblogonControl1", "boxedTextBox44Password", true));
            Assert.True(DbCc.HasNeededValues);

            Store.Disk.Set("Options1", "boxedCheckBox15ClearDbOnExit", true);
            On(frame, () => { frame.Close(); return 0; });
            string file = Directory.GetFiles(Path.Combine(drive, "NetzFolder"), "*.ini").Single(f => File.ReadAllText(f).Contains(database));
            Assert.Contains("boxedTextBox44Password=" + System.Environment.NewLine, File.ReadAllText(file));
        }

        /// <summary>
        /// The pick lists take the rows that the queue hands back from a procedure: one row goes out
        /// column by column through GotData, several rows through GotDatas and mark the caption; a
        /// pop list shows the display column and gives back the id of the row shown.
        /// </summary>
        [Fact]
        public void PickListsDistributeTheRowsOfAProcedure()
        {
            var rows = new DataTable();
            rows.Columns.Add("Id", typeof(long));
            rows.Columns.Add("Name");
            rows.Rows.Add(7L, "Ann");
            var pick = new DBpick { Caption = "Person" };
            var got = new System.Collections.Generic.List<string>();
            pick.GotData += (column, text) => got.Add(column + "=" + text);
            pick.GotDatas += (column, text) => got.Add(column + ":" + text);
            pick.PickData = new DataTableSprocOutputs(rows, null, 0);
            Assert.Equal(new[] { "0=7", "1=Ann" }, got);
            Assert.Equal("Person", pick.Caption);
            rows.Rows.Add(8L, "Bob");
            got.Clear();
            pick.PickData = new DataTableSprocOutputs(rows, null, 0);
            Assert.Equal(new[] { "0:7", "1:Ann", "0:8", "1:Bob" }, got);
            Assert.Equal("Person *", pick.Caption);

            var pop = new DBpop { UseDataId = true };
            pop.SelectData = new DataTableSprocOutputs(rows, null, 0);
            Assert.Equal(new object[] { "Ann", "Bob" }, pop.Items.Cast<object>());
            Assert.Equal("7", pop.Text);
        }
    }
}