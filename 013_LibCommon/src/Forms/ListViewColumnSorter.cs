using System.Collections;
using System.Windows.Forms;

namespace LibCommon.Forms
{
    /// <summary>
    ///     This class is an implementation of the 'IComparer' interface.
    /// </summary>
    public class ListViewColumnSorter : IComparer
    {
        /// <summary>
        /// Compares cell text ignoring case, so "abc" and "ABC" sort as equal.
        /// </summary>
        private readonly CaseInsensitiveComparer _objectCompare;

        /// <summary>
        ///     Class constructor.  Initializes various elements
        /// </summary>
        public ListViewColumnSorter()
        {
            // Initialize the column to '0'.
            SortColumn = 0;

            // Initialize the sort order to 'ascending'.
            Order = SortOrder.Ascending;

            // Initialize the CaseInsensitiveComparer object.
            _objectCompare = new CaseInsensitiveComparer();
        }

        /// <summary>
        ///     Gets or sets the sort order.
        /// </summary>
        public SortOrder Order { get; set; }

        /// <summary>
        ///     Gets or sets the sort column.
        /// </summary>
        public int SortColumn { get; set; }

        /// <summary>
        /// Any order other than Ascending, including None, flips to Ascending.
        /// </summary>
        public void ReverseSortOrder()
        {
            Order = Order == SortOrder.Ascending ? SortOrder.Descending : SortOrder.Ascending;
        }

        /// <summary>
        ///     This method implements the Compare method.
        /// </summary>
        /// <param name="x">An element within the object.</param>
        /// <param name="y">An element within the object.</param>
        public int Compare(object x, object y)
        {
            // Both items must be ListViewItems with a subitem at SortColumn, or the cast or index
            // throws.
            var listviewX = (ListViewItem) x;
            var listviewY = (ListViewItem) y;

            // Compare the two items
            var result = _objectCompare.Compare(listviewX.SubItems[SortColumn].Text, listviewY.SubItems[SortColumn].Text);

            // Determine whether the sort order is descending.
            switch (Order)
            {
                case SortOrder.Ascending:
                    // Return the result of the comparison.
                    return result;
                case SortOrder.Descending:
                    // Invert the result of the comparison.
                    return -result;
                // SortOrder.None leaves the list in its current order by calling every pair equal.
                default:
                    // Return '0' to indicate they are equal.
                    return 0;
            }
        }
    }
}
