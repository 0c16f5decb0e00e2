/*
 * Code-behind for a view with unused and used tag lists, plus a reusable drag-and-drop helper for
 * WPF list boxes and a check that refuses the "Scenario" tag. On load, two DragAndDropBehavior
 * instances are wired, one for each direction between the lists. The behavior records the clicked
 * item on a left press and starts a drag once the mouse passes the system drag threshold. It
 * highlights a target list on drag enter and, on drop, runs ScenarioTagChecked before handing the
 * item to the caller's callback. MoveTagOnDoubleClick applies the same check before executing a
 * command with a one-item array.
 */
using System.Diagnostics.Contracts;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using SharedResources;
using SharedResources.Extensions;

namespace Publisher.Views
{
    /// <summary>
    ///     Interaction logic for TagsView.xaml
    /// </summary>
    public partial class TagsView
    {
        public TagsView()
        {
            this.InitializeComponent();
            Loaded += OnLoaded;
        }

        private void OnLoaded(object sender, RoutedEventArgs routedEventArgs)
        {
            // Set replaces a behavior's callback, so each direction gets its own instance with its
            // own drag state.
            var behavior = new DragAndDropBehavior<string>();
            behavior.Set(this.UnusedTagsList, this.UsedTagsList, (source, item) =>
            {
                var vm = (PublisherViewModel)DataContext;

            });

            var behaviorReverse = new DragAndDropBehavior<string>();
            behaviorReverse.Set(this.UsedTagsList, this.UnusedTagsList, (source, item) =>
            {
                var vm = (PublisherViewModel)DataContext;
            });
        }

        private void MoveToUnusedBtn_OnClick(object sender, RoutedEventArgs e)
        {
            var vm = (PublisherViewModel)DataContext;

        }

        private void MoveToUsedBtn_OnClick(object sender, RoutedEventArgs e)
        {
            var vm = (PublisherViewModel)DataContext;
        }

        private void UnusedTagsList_OnPreviewMouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
        }

        private void UsedTagsList_OnPreviewMouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
        }

        /// <summary>
        /// Finds the item under the mouse and casts it to string; a null item does nothing, and a
        /// Scenario item is refused with a message.
        /// </summary>
        private void MoveTagOnDoubleClick(MouseButtonEventArgs e, ListBox listBox, ICommand commandForItem)
        {
            if (listBox != null)
            {
                var item = (string)listBox.GetObjectAtPoint<ListBoxItem>(e.GetPosition(listBox));

                if (item != null)
                {
                    var items = new[] { item };
                    if (ScenarioTagChecked.Check(items))
                    {
                        commandForItem.Execute(items);
                    }
                }

                // Marked handled whenever a list box is given, even when nothing moved, so the
                // double click goes no further.
                e.Handled = true;
            }
        }
    }

    /// <summary>
    /// Holds the Scenario rule that both the double-click path and the drop handler use.
    /// </summary>
    class ScenarioTagChecked
    {
        /// <summary>
        /// Checks that the provided tag list does not contain the 'Scenario' tag; shows a message if it does.
        /// </summary>
        public static bool Check(System.Collections.Generic.IEnumerable<string> tags)
        {
            if (tags == null)
                throw new System.ArgumentNullException("tags");

            // An exact, case-sensitive match; an empty sequence is allowed.
            var allowed = !tags.Contains("Scenario");
            if (allowed == false)
            {
                ModernMessageBox.Show(MessageBoxTemplates.ScenarioTagNotAllowed);
            }
            return allowed;
        }
    }

    /// <summary>
    /// Mouse down sets _itemDragged and _mouseDownPt, and mouse move reads them. Every target wired
    /// through an instance calls the callback passed in the last Set call.
    /// </summary>
    public class DragAndDropBehavior<TItem> where TItem : class
    {
        /// <summary>
        /// The drag payload carries its source list, so targets can reject drops back onto the list
        /// the item came from.
        /// </summary>
        private class DragDropContainer
        {
            public DragDropContainer(TItem item, ListBox source)
            {
                Item = item;
                Source = source;
            }

            public TItem Item { get; set; }
            public ListBox Source { get; set; }
        }



        private TItem _itemDragged;
        private Point? _mouseDownPt;
        private System.Action<ListBox, TItem> _onDrop;

        public void Set(ListBox source, ListBox target, System.Action<ListBox, TItem> onDrop)
        {
            source.PreviewMouseDown += SourceOnPreviewMouseDown;
            source.MouseMove += SourceOnMouseMove;

            _onDrop = onDrop;

            target.AllowDrop = true;
            target.DragEnter += TargetOnDragEnter;
            target.DragLeave += TargetOnDragLeave;
            target.Drop += TargetOnDrop;
        }


        private void TargetOnDragLeave(object sender, DragEventArgs dragEventArgs)
        {
            var target = (ListBox)sender;
            // Restores the background that drag enter replaced with the highlight.
            target.Background = System.Windows.Media.Brushes.Black;
        }

        private void TargetOnDrop(object sender, DragEventArgs e)
        {
            var target = (ListBox)sender;
            // The highlight is cleared before the early return, so a rejected drop also leaves no
            // highlight behind.
            target.Background = System.Windows.Media.Brushes.Black;
            var data = (DragDropContainer)e.Data.GetData(typeof(DragDropContainer));
            if (data == null || sender == data.Source)
                return;

            // ToString lets any TItem go through the string-based Scenario check.
            if (ScenarioTagChecked.Check(new[] { data.Item.ToString() }))
            {
                _onDrop(sender as ListBox, data.Item);
            }
        }

        private void TargetOnDragEnter(object sender, DragEventArgs e)
        {
            var lb = sender as ListBox;
            if (lb == null)
                return;

            // Refuses drags that this instance did not start and drags whose payload is not a
            // container.
            if (_itemDragged == null || e.Data.GetData(typeof(DragDropContainer)) == null)
            {
                e.Effects = DragDropEffects.None;
                e.Handled = true;
                return;
            }

            // Compares names, not references, so two lists with the same Name count as the same
            // list.
            if (((DragDropContainer)e.Data.GetData(typeof(DragDropContainer))).Source.Name == lb.Name)
            {
                e.Effects = DragDropEffects.None;
                e.Handled = true;
                return;
            }

            // The highlight brush is parsed from a hex colour string.
            var converter = new System.Windows.Media.BrushConverter();
            var brush = (System.Windows.Media.Brush)converter.ConvertFromString("#3FB8860B");
            lb.Background = brush;

            e.Effects = DragDropEffects.Move;
        }

        private void SourceOnMouseMove(object sender, MouseEventArgs e)
        {
            Contract.Assert(sender as ListBox != null);

            // Releasing the left button clears the pending item; otherwise mouse down would ignore
            // every later press.
            if (_itemDragged == null || e.LeftButton != MouseButtonState.Pressed)
            {
                _itemDragged = null;
                e.Handled = true;
                return;
            }

            if (_mouseDownPt == null)
            {
                e.Handled = true;
                return;
            }

            var currentPoint = e.GetPosition((ListBox)sender);
            var xDiff = System.Math.Abs(_mouseDownPt.Value.X - currentPoint.X);
            var yDiff = System.Math.Abs(_mouseDownPt.Value.Y - currentPoint.Y);
            // The drag waits only while both axes stay under their thresholds. For example, with a
            // horizontal threshold of 4, a 5-pixel sideways move starts the drag even with no
            // vertical change.
            if (xDiff < SystemParameters.MinimumHorizontalDragDistance &&
                yDiff < SystemParameters.MinimumVerticalDragDistance)
            {
                e.Handled = true;
                return;
            }

            if (_itemDragged == null)
            {
                e.Handled = true;
                return;
            }

            var data = new DragDropContainer(_itemDragged, sender as ListBox);
            // DoDragDrop blocks until the drag ends; the item stays pending until a later move
            // with the button up clears it.
            DragDrop.DoDragDrop((ListBox)sender, data, DragDropEffects.All);
            e.Handled = true;
        }

        private void SourceOnPreviewMouseDown(object sender, MouseButtonEventArgs e)
        {
            // While an item is pending, further presses keep the original point and item.
            if (_itemDragged != null)
                return;

            var lb = sender as ListBox;

            if (e.ChangedButton == MouseButton.Left)
            {
                _mouseDownPt = e.GetPosition(lb);
                _itemDragged = (TItem)lb.GetObjectAtPoint<ListBoxItem>(_mouseDownPt.Value);
            }
            else
            {
                // A non-left press drops the pending item and point, cancelling any drag that has
                // not started.
                _mouseDownPt = null;
                _itemDragged = null;
            }
        }
    }
}
