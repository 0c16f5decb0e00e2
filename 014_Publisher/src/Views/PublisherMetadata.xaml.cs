/*
 * Code-behind for the item metadata view, which accepts a path dropped on its grid as the content
 * folder of the selected item. DragEnter only decides the cursor effect. Drop reads the first file
 * or text entry and writes it to the current item's Content.ContentFolder. EnterPbo runs the view
 * model's folder selection command.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;

namespace Publisher.Views
{
    public partial class PublisherMetadata
    {
        /// <summary>
        /// Resolved through DataContext on every read, so it needs a PublisherViewModel context and
        /// is null when nothing is selected.
        /// </summary>
        private WorkshopItemViewModel CurrentItem
        {
            get { return PublisherViewModel.CurrentSelectedItem; }
        }

        private PublisherViewModel PublisherViewModel
        {
            get { return (PublisherViewModel)this.DataContext; }
        }

        public void EnterPbo()
        {
            PublisherViewModel.SelectContentFolderCommand.Execute(null);
        }

        public PublisherMetadata()
        {
            InitializeComponent();
        }

        /// <summary>
        /// File and text drags show a move cursor, and all others show no-drop. Marking the event
        /// handled stops child elements from changing the effect.
        /// </summary>
        private void MetadataGrid_PreviewDragEnter(object sender, DragEventArgs e)
        {
            var formats = e.Data.GetFormats(true);
            if (formats.Contains(DataFormats.FileDrop) || formats.Contains(DataFormats.Text))
            {
                e.Effects = DragDropEffects.Move;
            }
            else
            {
                e.Effects = DragDropEffects.None;
            }

            e.Handled = true;
        }

        private void MetadataGrid_PreviewDrop(object sender, DragEventArgs e)
        {
            IEnumerable<string> data = null;
            // File drops are preferred over text, and only the first path is kept. With no
            // selected item, the drop is consumed without effect.
            if (e.Data.GetFormats(true).Contains(DataFormats.FileDrop))
            {
                data = (IEnumerable<string>)e.Data.GetData(DataFormats.FileDrop);
            }
            else if (e.Data.GetDataPresent(DataFormats.Text))
            {
                var text = (string)e.Data.GetData(DataFormats.Text);
                data = new string[] { text };
            }

            if (data != null && data.Any())
            {
                var path = data.First();
                if (this.CurrentItem != null)
                {
                    this.CurrentItem.Content.ContentFolder = path;
                }
            }

            e.Handled = true;
        }
    }
}
