using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Win32;
using imageToPAA;
using Xunit;
using static Tests.Imageto012.Imageto012Program;

namespace Tests.Imageto012
{
    /// <summary>012's jobs, driven through formMain's controls and handlers as the program joins them.</summary>
    public class Imageto012Tests
    {
        [Fact]
        public void AddSourceDirectory_ScansTheLastFolder_WithAndWithoutSubDirectories()
        {
            using (var program = new Imageto012Program())
            {
                program.Image("rock_co.png", 4, 4);
                program.Image("wall_co.tga", 4, 4);
                program.Image("UPPER.PNG", 4, 4);
                File.WriteAllText(Path.Combine(program.Temp, "notes.txt"), "x");
                program.Image(@"sub/deep_co.jpg", 4, 4);
                Registry.SetValue(@"HKEY_CURRENT_USER\" + Node, "srcDir", program.Temp);
                formMain form = program.Open();

                using (new Imageto012Dialogs(Imageto012Dialogs.Answer("OK")))
                    Click(form, "browseSource");
                Assert.Equal(new[] { "rock_co", "wall_co" }, Names(form).OrderBy(n => n));

                Get<CheckBox>(form, "optSubDirs").Checked = true;
                using (new Imageto012Dialogs(Imageto012Dialogs.Answer("OK")))
                    Click(form, "browseSource");
                Assert.Equal(new[] { "deep_co", "rock_co", "wall_co" }, Names(form).OrderBy(n => n));
                Assert.Equal("Added: 1 (2 duplicate(s))", Get<Label>(form, "textStatus").Text);
                Assert.All(Table(form).Items.Cast<ListViewItem>(), i => Assert.True(i.Checked));
                Assert.Equal(program.Temp, Registry.GetValue(@"HKEY_CURRENT_USER\" + Node, "srcDir", null));
            }
        }

        [Fact]
        public void DragDrop_AddsFilesAndFolders_KeepsLowerCaseTexturesOnce()
        {
            using (var program = new Imageto012Program())
            {
                string single = program.Image("single_co.png", 4, 4);
                program.Image(@"drop/a_co.jpg", 4, 4);
                program.Image(@"drop/b_co.TGA", 4, 4);
                formMain form = program.Open();
                var drop = new DataObject(DataFormats.FileDrop, new[] { single, Path.Combine(program.Temp, "drop"), single });

                Raise(Table(form), "OnDragDrop", new DragEventArgs(drop, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy));

                Assert.Equal(new[] { "a_co", "single_co" }, Names(form));
                Assert.Equal("File not added: single_co", Get<Label>(form, "textStatus").Text);
            }
        }

        [Fact]
        public void AddSourceDirectory_WithNoTexture_SaysSo()
        {
            using (var program = new Imageto012Program())
            {
                File.WriteAllText(Path.Combine(program.Temp, "notes.txt"), "x");
                Registry.SetValue(@"HKEY_CURRENT_USER\" + Node, "srcDir", program.Temp);
                formMain form = program.Open();
                var dialogs = new Imageto012Dialogs(Imageto012Dialogs.Answer("OK"), Imageto012Dialogs.Answer("OK"));
                using (dialogs)
                    Click(form, "browseSource");
                Assert.Equal("Error!", dialogs.Captions.Last());
                Assert.Empty(Names(form));
            }
        }

        [Fact]
        public void ManageList_ExclusionsNamingChartResetMenuDeleteAndSort()
        {
            using (var program = new Imageto012Program())
            {
                formMain form = program.Open();
                foreach (string name in new[] { "b_co.png", "a_photo.jpg", "c_nohq.tga", "d.png" })
                    form.AddFile(program.Image(name, 4, 4));
                ListView table = Table(form);
                Func<string> checkedNames = () => string.Join(",", table.Items.Cast<ListViewItem>().Where(i => i.Checked).Select(i => i.Text));
                Assert.Equal(new[] { "a_photo", "b_co", "c_nohq", "d" }, Names(form));

                Get<CheckBox>(form, "optJPG").Checked = true;
                Assert.Equal("b_co,c_nohq,d", checkedNames());
                Assert.Equal(formMain.foregroundExcluded, table.Items[0].SubItems[0].ForeColor);
                Get<CheckBox>(form, "optCheckName").Checked = true;
                Assert.Equal("b_co,c_nohq", checkedNames());
                Get<CheckBox>(form, "optJPG").Checked = false;
                Get<CheckBox>(form, "optCheckName").Checked = false;
                Assert.Equal("a_photo,b_co,c_nohq,d", checkedNames());

                ContextMenuStrip menu = Get<ContextMenuStrip>(form, "fileTableContextMenu");
                Click(form, "uncheckAllToolStripMenuItem");
                Assert.Equal("", checkedNames());
                Click(form, "checkAllToolStripMenuItem");
                Assert.Equal("a_photo,b_co,c_nohq,d", checkedNames());
                table.Items[1].Selected = true;
                Click(form, "invertSelectionToolStripMenuItem");
                Assert.Equal(new[] { "a_photo", "c_nohq", "d" }, table.SelectedItems.Cast<ListViewItem>().Select(i => i.Text));
                Raise(table, "OnKeyDown", new KeyEventArgs(Keys.Delete));
                Assert.Equal(new[] { "b_co" }, Names(form));
                Assert.False(form.IsDisposed);

                foreach (string name in new[] { "a_photo.jpg", "d.png" })
                    form.AddFile(Path.Combine(program.Temp, name));
                Click(form, "selectAllToolStripMenuItem");
                Assert.Equal(3, table.SelectedItems.Count);
                Raise(table, "OnColumnClick", new ColumnClickEventArgs(0));
                Assert.Equal(new[] { "d", "b_co", "a_photo" }, Names(form));
                Raise(table, "OnColumnClick", new ColumnClickEventArgs(0));
                Assert.Equal(new[] { "a_photo", "b_co", "d" }, Names(form));
                Raise(table, "OnColumnClick", new ColumnClickEventArgs(1));
                Assert.Equal(new[] { ".png", ".png", ".jpg" }, table.Items.Cast<ListViewItem>().Select(i => i.SubItems[1].Text));

                Click(form, "resetList");
                Assert.Empty(Names(form));
            }
        }

        [Fact]
        public void CheckImageList_MarksPowerOfTwoTexturesAndTheOthers()
        {
            using (var program = new Imageto012Program())
            {
                formMain form = program.Open();
                foreach (string name in new[] { "ok_co.png", "odd_co.png", "ok_co.tga", "odd_co.tga", "gone_co.jpg", "broken_co.tga" })
                    form.AddFile(program.Image(name, name.StartsWith("ok") ? 64 : 48, 32));
                File.WriteAllBytes(Path.Combine(program.Temp, "broken_co.tga"), new byte[5]);
                File.Delete(Path.Combine(program.Temp, "gone_co.jpg"));

                Click(form, "CheckImageList");

                var colours = Table(form).Items.Cast<ListViewItem>().ToDictionary(i => Path.GetFileName(i.SubItems[2].Text), i => i.ForeColor);
                Assert.Equal(formMain.foregroundOK, colours["ok_co.png"]);
                Assert.Equal(formMain.foregroundUNK, colours["odd_co.png"]);
                Assert.Equal(formMain.foregroundOK, colours["ok_co.tga"]);
                Assert.Equal(formMain.foregroundUNK, colours["odd_co.tga"]);
                Assert.Equal(formMain.foregroundNOK, colours["gone_co.jpg"]);
                Assert.Equal(formMain.foregroundUNK, colours["broken_co.tga"]);
                Assert.Contains("Checking 'odd_co' - has an incorrect file size", Get<RichTextBox>(form, "stdoutBox").Text);
                Assert.Equal("File list checked.", Get<Label>(form, "textStatus").Text);
            }
        }
    }
}
