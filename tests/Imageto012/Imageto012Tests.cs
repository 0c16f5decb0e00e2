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

        [Fact]
        public void ProcessFiles_ConvertsEachCheckedFile_IntoTheChosenFolder()
        {
            using (var program = new Imageto012Program())
            {
                formMain form = program.Open();
                string source = program.Image("rock_co.png", 4, 4);
                string skipped = program.Image("skip_co.png", 4, 4);
                string dest = Path.Combine(program.Temp, "out");
                Directory.CreateDirectory(dest);
                form.AddFile(source);
                form.AddFile(skipped);
                Table(form).Items[1].Checked = false;
                // Without the override option an existing result stays as it is.
                form.AddFile(program.Image("wall_co.png", 4, 4));
                File.WriteAllText(Path.Combine(dest, "wall_co.paa"), "old");
                Get<CheckBox>(form, "optOverride").Checked = false;
                Get<CheckBox>(form, "optDest").Checked = true;
                Get<TextBox>(form, "optDestDir").Text = dest;
                Pump(300);

                var dialogs = new Imageto012Dialogs(Imageto012Dialogs.Answer("Yes"));
                using (dialogs)
                    Click(form, "btnValidate");

                Assert.Equal("Process the selection files?", dialogs.Captions.Single());
                Assert.StartsWith("PAA stand-in rock_co.png", File.ReadAllText(Path.Combine(dest, "rock_co.paa")));
                Assert.False(File.Exists(Path.ChangeExtension(source, ".paa")));
                Assert.False(File.Exists(Path.Combine(dest, "skip_co.paa")));
                Assert.Equal("old", File.ReadAllText(Path.Combine(dest, "wall_co.paa")));
                Assert.Equal(formMain.foregroundProceededOK, Table(form).Items[0].SubItems[0].ForeColor);
                Assert.False(Table(form).Items[0].Checked);
                Assert.Equal("1 file(s) converted successfully", Get<Label>(form, "textStatus").Text);
                Assert.Equal("&Process files", Get<Button>(form, "btnValidate").Text);
            }
        }

        [Fact]
        public void ProcessFiles_IntoTheSourceFolder_KeepsTheConvertedFile()
        {
            using (var program = new Imageto012Program())
            {
                formMain form = program.Open();
                string source = program.Image("rock_co.png", 4, 4);
                form.AddFile(source);
                Get<CheckBox>(form, "optDest").Checked = true;
                Get<TextBox>(form, "optDestDir").Text = program.Temp;
                Pump(300);

                using (new Imageto012Dialogs(Imageto012Dialogs.Answer("Yes")))
                    Click(form, "btnValidate");

                Assert.StartsWith("PAA stand-in rock_co.png", File.ReadAllText(Path.ChangeExtension(source, ".paa")));
                Assert.Equal("1 file(s) converted successfully", Get<Label>(form, "textStatus").Text);
            }
        }

        [Fact]
        public void ProcessFiles_SecondClickCancelsAfterTheCurrentFile_NoAsksNothing()
        {
            using (var program = new Imageto012Program())
            {
                formMain form = program.Open();
                foreach (string name in new[] { "a_co.png", "b_co.png", "c_co.png" })
                    form.AddFile(program.Image(name, 4, 4));
                Pump(300);

                using (new Imageto012Dialogs(Imageto012Dialogs.Answer("No")))
                    Click(form, "btnValidate");
                Assert.Empty(Directory.GetFiles(program.Temp, "*.paa"));

                var cancel = new System.Windows.Forms.Timer { Interval = 10 };
                cancel.Tick += (s, e) => { cancel.Stop(); Click(form, "btnValidate"); };
                using (cancel)
                using (new Imageto012Dialogs(f => { Imageto012Dialogs.Answer("Yes")(f); cancel.Start(); }))
                    Click(form, "btnValidate");

                Assert.Equal(new[] { "a_co.paa" }, Directory.GetFiles(program.Temp, "*.paa").Select(Path.GetFileName));
                Assert.Contains("Cancellation requested", Get<RichTextBox>(form, "stdoutBox").Text);
                Assert.Contains("User cancel", Get<RichTextBox>(form, "stdoutBox").Text);
            }
        }

        [Fact]
        public void ProcessFiles_FailedMoveAndMissingSource_AreMarkedFailed()
        {
            using (var program = new Imageto012Program())
            {
                formMain form = program.Open();
                string dest = Path.Combine(program.Temp, "out");
                Directory.CreateDirectory(Path.Combine(dest, "blocked_co.paa"));
                form.AddFile(program.Image("blocked_co.png", 4, 4));
                form.AddFile(program.Image("gone_co.png", 4, 4));
                File.Delete(Path.Combine(program.Temp, "gone_co.png"));
                Get<CheckBox>(form, "optDest").Checked = true;
                Get<TextBox>(form, "optDestDir").Text = dest;
                Pump(300);

                using (new Imageto012Dialogs(Imageto012Dialogs.Answer("Yes")))
                    Click(form, "btnValidate");

                string log = Get<RichTextBox>(form, "stdoutBox").Text;
                Assert.Contains("Failled to move: " + Path.Combine(program.Temp, "blocked_co.png"), log);
                Assert.Contains("Fail to process gone_co - Missing file", log);
                Assert.Contains("Failed to convert 2 file(s)", log);
                Assert.False(config.AttachedConsole);
                Assert.All(Table(form).Items.Cast<ListViewItem>(), i => Assert.Equal(formMain.foregroundProceededNOK, i.SubItems[0].ForeColor));
            }
        }

        [Fact]
        public void Details_ShowsSizesAndPreview_OpensFolderAndTexView()
        {
            using (var program = new Imageto012Program())
            {
                formMain form = program.Open();
                string tga = program.Image("wall_co.tga", 64, 32);
                form.AddFile(tga);
                string explorerLog = Path.Combine(Folder, "explorer.log"), texViewLog = Path.Combine(Install, "TexView2", "TexView.log");
                File.Delete(explorerLog);
                File.Delete(texViewLog);
                ListView table = Table(form);
                table.Items[0].Focused = true;
                Rectangle row = table.Items[0].Bounds;

                Raise(table, "OnMouseClick", new MouseEventArgs(MouseButtons.Right, 1, row.X + 5, row.Y + row.Height / 2, 0));
                Assert.Equal("x=64; y=32", Get<ContextMenuStrip>(form, "fileTableContextMenu").Items[1].Text);

                string size = null, dimensions = null;
                Image preview = null;
                using (new Imageto012Dialogs(details =>
                {
                    size = Get<Label>(details, "dataSizeInfo").Text;
                    dimensions = Get<Label>(details, "dataDimensions").Text;
                    preview = Get<PictureBox>(details, "dataPreview").Image;
                    Click(details, "browse");
                    Raise(Get<PictureBox>(details, "dataPreview"), "OnClick", EventArgs.Empty);
                    Click(details, "btnClose");
                }))
                    Click(form, "showDetailsToolStripMenuItem");
                Get<ContextMenuStrip>(form, "fileTableContextMenu").Close();

                Assert.Equal("The image size appears to be valid.", size);
                Assert.Equal("X=64 ; Y=32", dimensions);
                Assert.Equal(new Size(64, 32), preview.Size);
                Assert.Equal(new[] { program.Temp + " select wall_co.tga" }, Log(explorerLog));
                Assert.Equal(new[] { tga }, Log(texViewLog));

                Click(form, "openWithTexViewToolStripMenuItem");
                Assert.Equal(new[] { tga, tga }, Log(texViewLog));
            }
        }

        [Fact]
        public void Details_OfATextureOfOtherSizes_NamesTheBadSides()
        {
            using (var program = new Imageto012Program())
            {
                formMain form = program.Open();
                form.AddFile(program.Image("odd_co.png", 48, 32));
                ListView table = Table(form);
                table.Items[0].Focused = true;
                Rectangle row = table.Items[0].Bounds;
                Raise(table, "OnMouseClick", new MouseEventArgs(MouseButtons.Right, 1, row.X + 5, row.Y + row.Height / 2, 0));
                Assert.Equal("Conversion may not work!", Get<ContextMenuStrip>(form, "fileTableContextMenu").Items[1].ToolTipText);
                Assert.Equal(formMain.foregroundUNK, table.Items[0].ForeColor);

                string size = null;
                using (new Imageto012Dialogs(details => { size = Get<Label>(details, "dataSizeInfo").Text; Click(details, "btnClose"); }))
                    Click(form, "showDetailsToolStripMenuItem");
                Get<ContextMenuStrip>(form, "fileTableContextMenu").Close();

                Assert.Equal("X: 48 is not a power of 2.  You may convert it manually with TexView.", size);
            }
        }

        [Fact]
        public void NamingHelp_ListsEverySuffixTheChartChecks()
        {
            using (var program = new Imageto012Program())
            {
                formMain form = program.Open();
                string help = null;
                var dialogs = new Imageto012Dialogs(info => { help = Get<RichTextBox>(info, "RichTextBox3").Text; Click(info, "quit_help"); });
                using (dialogs)
                    Click(form, "btnInfo");

                Assert.Equal("Texture naming conventions", dialogs.Captions.Single());
                Assert.All(config.NamingConvSuffixes, suffix => Assert.Contains(suffix, help));
            }
        }

        [Fact]
        public void Options_AreKeptInTheRegistryBetweenRuns()
        {
            using (var program = new Imageto012Program())
            {
                formMain first = program.Open();
                Assert.True(Get<CheckBox>(first, "optOverride").Checked);
                foreach (string option in new[] { "optSubDirs", "optDest", "optCheckName", "optJPG", "optPNG", "optTGA" })
                    Get<CheckBox>(first, option).Checked = true;
                Get<CheckBox>(first, "optOverride").Checked = false;
                Get<TextBox>(first, "optDestDir").Text = program.Temp;
                Get<TextBox>(first, "optDestDir").Text = Path.Combine(program.Temp, "missing");
                first.Close();

                formMain second = program.Open();
                foreach (string option in new[] { "optSubDirs", "optDest", "optCheckName", "optJPG", "optPNG", "optTGA" })
                    Assert.True(Get<CheckBox>(second, option).Checked, option);
                Assert.False(Get<CheckBox>(second, "optOverride").Checked);
                Assert.Equal(program.Temp, Get<TextBox>(second, "optDestDir").Text);
                Assert.Equal(formMain.foregroundNOK, Get<TextBox>(first, "optDestDir").ForeColor);
            }
        }

        [Fact]
        public void StartUp_WarnsWithoutTheMachineKey_AndClosesWithoutTheConverter()
        {
            using (var program = new Imageto012Program())
            {
                Registry.LocalMachine.DeleteSubKeyTree(@"Software\TelviRix", false);
                var dialogs = new Imageto012Dialogs(Imageto012Dialogs.Answer("OK"));
                using (dialogs)
                    Assert.False(config.check());
                Assert.Equal(new[] { "Cannot start" }, dialogs.Captions);

                Registry.LocalMachine.CreateSubKey(@"Software\TelviRix").Dispose();
                try
                {
                    Assert.True(config.check());
                }
                finally
                {
                    Registry.LocalMachine.DeleteSubKeyTree(@"Software\TelviRix", false);
                }
            }

            using (var program = new Imageto012Program(Path.GetTempPath()))
            {
                var dialogs = new Imageto012Dialogs(Imageto012Dialogs.Answer("No"));
                formMain form;
                using (dialogs)
                    form = program.Open();
                Assert.Equal(new[] { "Cannot start" }, dialogs.Captions);
                Assert.True(form.IsDisposed);
            }
        }
    }
}
