/*
 * Filter editor hosted in a data grid column header: a text box for the value plus a toggle button
 * whose menu picks how that value is compared. When loaded, it walks up the visual tree to find
 * its grid and header and registers itself with both. It then sizes itself to the column and
 * applies a default comparison based on the column's type. Text columns get eight string
 * comparisons and checkbox columns get three state choices. Each menu choice runs a Select method
 * that stores the choice in FilterType and swaps the toggle's three images to match.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Imaging;
using Dorveren.Common.Controls.Primitives;
using Dorveren.Common.Helpers;

namespace Dorveren.Common.Controls
{
    public partial class FilterControl
    {
        /// <summary>
        /// Builds the XAML-defined parts (FilterTextBox, FilterTypeToggle, stackPanel); the links
        /// to the grid and header are only made later, in OnLoaded.
        /// </summary>
        public FilterControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Column name for this filter, registered as attached with an empty-string default and no
        /// change callback; the FilterColumn wrapper reads and writes it on this instance.
        /// </summary>
        public static readonly DependencyProperty FilterColumnProperty =
            DependencyProperty.RegisterAttached("FilterColumn", typeof(string), typeof(FilterControl),
                                                new PropertyMetadata(string.Empty, null));

        /// <summary>
        /// Filter value, held as a string with an empty-string default and no change callback.
        /// </summary>
        public static readonly DependencyProperty FilterValueProperty =
            DependencyProperty.RegisterAttached("FilterValue", typeof(string), typeof(FilterControl),
                                                new PropertyMetadata(string.Empty, null));

        #region Attached Properties

        public string FilterColumn
        {
            get { return (string) GetValue(FilterColumnProperty); }
            set { SetValue(FilterColumnProperty, value); }
        }

        /// <summary>
        /// Typed as object but stored as string: the setter casts, so assigning a non-string value
        /// throws InvalidCastException, and the getter only ever hands back a string or null.
        /// </summary>
        public object FilterValue
        {
            get { return (string) GetValue(FilterValueProperty); }
            set { SetValue(FilterValueProperty, (string) value); }
        }

        #endregion

        /// <summary>
        /// Grid found above this control in OnLoaded. It is null until then, and while it is null
        /// SetWidths and SetColumnType return without doing anything.
        /// </summary>
        private DataGrid containingGrid;
        /// <summary>
        /// Decides which menu ShowFilterOptionsMenu builds; it stays TextColumn unless
        /// SetColumnType finds a checkbox column.
        /// </summary>
        public DataGridColumnTypes ColumnType = DataGridColumnTypes.TextColumn;
        /// <summary>
        /// Header found in OnLoaded; its OwningColumn supplies the column to size against and
        /// classify.
        /// </summary>
        private DataGridColumnHeader owningColumnHeader;
        /// <summary>
        /// Current comparison, written by the Select methods; it is public, so code outside this
        /// class can read or overwrite it.
        /// </summary>
        public FilterType FilterType;

        /// <summary>
        /// Fits the control to its column's current width. Only exact DataGridTextColumn and
        /// DataGridCheckBoxColumn types are handled, because the check compares GetType, so derived
        /// column types fall through and nothing changes.
        /// </summary>
        public void SetWidths()
        {
            if (containingGrid == null) return;
            var column = GetParentColumn();

            if (column == null) return;

            if (column.GetType() == typeof (DataGridTextColumn))
            {
                var textColumn = (DataGridTextColumn) column;
                // The text box gets the column width less 33: a 120-wide column gives an 87-wide
                // box, while a 30-wide column gives -3 and takes the branch below that hides both
                // parts.
                var width = textColumn.ActualWidth - 33;

                // Hidden through Opacity rather than Visibility, so both parts keep their place in
                // layout.
                if (width <= 1)
                {
                    FilterTextBox.Opacity = 0;
                    FilterTypeToggle.Opacity = 0;
                }
                else
                {
                    // Shows both parts again, so a column widened after being narrow gets its box
                    // back.
                    FilterTextBox.Opacity = 100;
                    FilterTypeToggle.Opacity = 100;
                    FilterTextBox.Width = width;
                }
            }

            // A checkbox column has no text to type, so only the toggle stays visible and is
            // nudged left. The layout grid's second column is squeezed to zero so the star-sized
            // first column fills the whole column width.
            if (column.GetType() == typeof (DataGridCheckBoxColumn))
            {
                var checkBoxColumn = (DataGridCheckBoxColumn) column;

                FilterTextBox.Opacity = 0;
                FilterTypeToggle.Opacity = 100;
                FilterTypeToggle.Margin = new Thickness(-7, 0, 0, 0);


                stackPanel.Width = checkBoxColumn.ActualWidth;
                stackPanel.ColumnDefinitions[0].Width = new GridLength(1, GridUnitType.Star);
                stackPanel.ColumnDefinitions[1].Width = new GridLength(0);
            }
        }

        /// <summary>
        /// Records the column's kind and applies its default comparison: Contains for text columns
        /// and Both for checkbox columns. The handlers are called directly with a null sender and
        /// args, which they never read. Any other column type keeps the current ColumnType and
        /// FilterType.
        /// </summary>
        public void SetColumnType()
        {
            if (containingGrid == null) return;

            var column = GetParentColumn();

            if (column == null) return;

            var columnType = column.GetType();

            if (columnType == typeof (DataGridTextColumn))
            {
                ColumnType = DataGridColumnTypes.TextColumn;
                SelectContains(null, null);
            }

            if (columnType == typeof (DataGridCheckBoxColumn))
            {
                ColumnType = DataGridColumnTypes.CheckBoxColumn;
                // Default to Both
                SelectBoth(null, null);
            }
        }

        /// <summary>
        /// Returns null until OnLoaded has found a header, so the callers' null checks also cover a
        /// control that is not yet loaded.
        /// </summary>
        private object GetParentColumn()
        {
            if (owningColumnHeader == null) return null;
            return owningColumnHeader.OwningColumn;
        }

        /// <summary>
        /// Connects the control to its surroundings once it is in the visual tree. The grid and
        /// header must be found before SetWidths and SetColumnType run, because both depend on
        /// them. Adding itself to the grid's FilterControls and setting the header's FilterControl
        /// lets each of them reach this control.
        /// </summary>
        private void OnLoaded(object sender, RoutedEventArgs e)
        {
            // Nearest DataGrid ancestor; it is null when the control is not inside one, which
            // turns the sizing and typing calls below into no-ops.
            containingGrid = CommonUtils.FindUpVisualTree<DataGrid>(this);

            if (containingGrid != null) containingGrid.FilterControls.Add(this);

            // The result is dereferenced directly, so a DataGridColumnHeader must exist above this
            // control or the next line throws.
            owningColumnHeader = CommonUtils.FindUpVisualTree<DataGridColumnHeader>(this);
            owningColumnHeader.FilterControl = this;

            SetWidths();
            SetColumnType();
        }

        /// <summary>
        /// Builds a fresh menu on every click, so it always matches the current ColumnType, and
        /// binds each item to the Select method that applies that choice. The menu is attached to
        /// the clicked button through ContextMenuService, positioned relative to it, and then
        /// opened.
        /// </summary>
        private void ShowFilterOptionsMenu(object sender, RoutedEventArgs e)
        {
            // Unchecked cast: raising this from anything but an ImageButton throws
            // InvalidCastException.
            var imageButton = (ImageButton) sender;
            var contextMenu = new ContextMenu();
            var padding = new Thickness(2, 0, 2, 0);

            // Eight string comparisons, each with its enabled-state icon and the shared padding.
            if (ColumnType == DataGridColumnTypes.TextColumn)
            {
                contextMenu.AddMenuItem("Equals",
                                        "/Dorveren.Common.Controls;component/Assets/DataGrid/icn_equals_enabled.png",
                                        SelectEquals, padding);

                contextMenu.AddMenuItem("Does Not Equal",
                                        "/Dorveren.Common.Controls;component/Assets/DataGrid/icn_doesNotEqual_enabled.png",
                                        SelectDoesNotEqual, padding);

                contextMenu.AddMenuItem("Starts With",
                                        "/Dorveren.Common.Controls;component/Assets/DataGrid/icn_startsWith_enabled.png",
                                        SelectStartsWith, padding);

                contextMenu.AddMenuItem("Does not Start With",
                                        "/Dorveren.Common.Controls;component/Assets/DataGrid/icn_doesNotStartWith_enabled.png",
                                        SelectDoesNotStartWith, padding);

                contextMenu.AddMenuItem("Ends With",
                                        "/Dorveren.Common.Controls;component/Assets/DataGrid/icn_endsWith_enabled.png",
                                        SelectEndsWith, padding);

                contextMenu.AddMenuItem("Does Not End With",
                                        "/Dorveren.Common.Controls;component/Assets/DataGrid/icn_doesNotEndWith_enabled.png",
                                        SelectDoesNotEndWith, padding);

                contextMenu.AddMenuItem("Contains",
                                        "/Dorveren.Common.Controls;component/Assets/DataGrid/icn_contains_enabled.png",
                                        SelectContains, padding);

                contextMenu.AddMenuItem("Does Not Contain",
                                        "/Dorveren.Common.Controls;component/Assets/DataGrid/icn_doesNotContain_enabled.png",
                                        SelectDoesNotContain, padding);
            }

            // Three state choices; only one of the two branches runs, since ColumnType holds a
            // single value.
            if (ColumnType == DataGridColumnTypes.CheckBoxColumn)
            {
                contextMenu.AddMenuItem("Both",
                                        "/Dorveren.Common.Controls;component/Assets/DataGrid/icn_filter_both-check-notChecked_enabled.png",
                                        SelectBoth, padding);

                contextMenu.AddMenuItem("Checked",
                                        "/Dorveren.Common.Controls;component/Assets/DataGrid/icn_filter_checked_enabled.png",
                                        SelectChecked, padding);

                contextMenu.AddMenuItem("Not Checked",
                                        "/Dorveren.Common.Controls;component/Assets/DataGrid/icn_filter_notChecked_enabled.png",
                                        SelectNotChecked, padding);
            }

            imageButton.SetValue(ContextMenuService.ContextMenuProperty, contextMenu);
            contextMenu.SetRelativePosition(imageButton);

            contextMenu.IsOpen = true;
        }

        #region Text Option Methods

        /// <summary>
        /// Every Select method follows this pattern. It stores the comparison in FilterType, then
        /// gives the toggle new pressed, normal and mouse-over images so the choice shows in every
        /// button state. Sender and args are ignored, which lets SetColumnType pass nulls. The
        /// images are relative resource URIs into the Dorveren.Common.Controls assembly.
        /// </summary>
        public void SelectEquals(object sender, RoutedEventArgs e)
        {
            FilterType = FilterType.EQUALS;

            FilterTypeToggle.ImageSourcePressed =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_equals_press.png",
                                        UriKind.Relative));
            FilterTypeToggle.ImageSourceNormal =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_equals_enabled.png",
                                        UriKind.Relative));
            FilterTypeToggle.ImageSourceMouseOver =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_equals_over.png",
                                        UriKind.Relative));
        }

        /// <summary>
        /// Inverse of SelectEquals, with its own three icons.
        /// </summary>
        public void SelectDoesNotEqual(object sender, RoutedEventArgs e)
        {
            FilterType = FilterType.DOESNOTEQUAL;

            FilterTypeToggle.ImageSourcePressed =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_doesNotEqual_press.png",
                                        UriKind.Relative));
            FilterTypeToggle.ImageSourceNormal =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_doesNotEqual_enabled.png",
                                        UriKind.Relative));
            FilterTypeToggle.ImageSourceMouseOver =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_doesNotEqual_over.png",
                                        UriKind.Relative));
        }

        /// <summary>
        /// Prefix comparison; same store-then-swap-images pattern as SelectEquals.
        /// </summary>
        public void SelectStartsWith(object sender, RoutedEventArgs e)
        {
            FilterType = FilterType.STARTSWITH;

            FilterTypeToggle.ImageSourcePressed =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_startsWith_press.png",
                                        UriKind.Relative));
            FilterTypeToggle.ImageSourceNormal =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_startsWith_enabled.png",
                                        UriKind.Relative));
            FilterTypeToggle.ImageSourceMouseOver =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_startsWith_over.png",
                                        UriKind.Relative));
        }

        /// <summary>
        /// Inverse of SelectStartsWith.
        /// </summary>
        public void SelectDoesNotStartWith(object sender, RoutedEventArgs e)
        {
            FilterType = FilterType.DOESNOTSTARTWITH;

            FilterTypeToggle.ImageSourcePressed =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_doesNotStartWith_press.png",
                                        UriKind.Relative));
            FilterTypeToggle.ImageSourceNormal =
                new BitmapImage(
                    new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_doesNotStartWith_enabled.png",
                            UriKind.Relative));
            FilterTypeToggle.ImageSourceMouseOver =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_doesNotStartWith_over.png",
                                        UriKind.Relative));
        }

        /// <summary>
        /// Suffix comparison; same pattern as SelectEquals.
        /// </summary>
        public void SelectEndsWith(object sender, RoutedEventArgs e)
        {
            FilterType = FilterType.ENDSWITH;

            FilterTypeToggle.ImageSourcePressed =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_endsWith_press.png",
                                        UriKind.Relative));
            FilterTypeToggle.ImageSourceNormal =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_endsWith_enabled.png",
                                        UriKind.Relative));
            FilterTypeToggle.ImageSourceMouseOver =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_endsWith_over.png",
                                        UriKind.Relative));
        }

        /// <summary>
        /// Inverse of SelectEndsWith.
        /// </summary>
        public void SelectDoesNotEndWith(object sender, RoutedEventArgs e)
        {
            FilterType = FilterType.DOESNOTENDWITH;

            FilterTypeToggle.ImageSourcePressed =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_doesNotEndWith_press.png",
                                        UriKind.Relative));
            FilterTypeToggle.ImageSourceNormal =
                new BitmapImage(
                    new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_doesNotEndWith_enabled.png",
                            UriKind.Relative));
            FilterTypeToggle.ImageSourceMouseOver =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_doesNotEndWith_over.png",
                                        UriKind.Relative));
        }

        /// <summary>
        /// Substring comparison; SetColumnType applies it as the default for text columns.
        /// </summary>
        public void SelectContains(object sender, RoutedEventArgs e)
        {
            FilterType = FilterType.CONTAINS;

            FilterTypeToggle.ImageSourcePressed =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_contains_press.png",
                                        UriKind.Relative));
            FilterTypeToggle.ImageSourceNormal =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_contains_enabled.png",
                                        UriKind.Relative));
            FilterTypeToggle.ImageSourceMouseOver =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_contains_over.png",
                                        UriKind.Relative));
        }

        /// <summary>
        /// Inverse of SelectContains.
        /// </summary>
        public void SelectDoesNotContain(object sender, RoutedEventArgs e)
        {
            FilterType = FilterType.DOESNOTCONTAIN;

            FilterTypeToggle.ImageSourcePressed =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_doesNotContain_press.png",
                                        UriKind.Relative));
            FilterTypeToggle.ImageSourceNormal =
                new BitmapImage(
                    new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_doesNotContain_enabled.png",
                            UriKind.Relative));
            FilterTypeToggle.ImageSourceMouseOver =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_doesNotContain_over.png",
                                        UriKind.Relative));
        }

        #endregion

        #region Checkbox Option Methods

        /// <summary>
        /// Default for checkbox columns, applied by SetColumnType; its icon set combines the
        /// checked and unchecked images.
        /// </summary>
        public void SelectBoth(object sender, RoutedEventArgs e)
        {
            FilterType = FilterType.BOTH;

            FilterTypeToggle.ImageSourcePressed =
                new BitmapImage(
                    new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_filter_both-check-notChecked_press.png",
                            UriKind.Relative));
            FilterTypeToggle.ImageSourceNormal =
                new BitmapImage(
                    new Uri(
                        "/Dorveren.Common.Controls;component/Assets/DataGrid/icn_filter_both-check-notChecked_enabled.png",
                        UriKind.Relative));
            FilterTypeToggle.ImageSourceMouseOver =
                new BitmapImage(
                    new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_filter_both-check-notChecked_over.png",
                            UriKind.Relative));
        }

        /// <summary>
        /// Chooses the checked state; same pattern as the text options.
        /// </summary>
        public void SelectChecked(object sender, RoutedEventArgs e)
        {
            FilterType = FilterType.CHECKED;

            FilterTypeToggle.ImageSourcePressed =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_filter_checked_press.png",
                                        UriKind.Relative));
            FilterTypeToggle.ImageSourceNormal =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_filter_checked_enabled.png",
                                        UriKind.Relative));
            FilterTypeToggle.ImageSourceMouseOver =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_filter_checked_over.png",
                                        UriKind.Relative));
        }

        /// <summary>
        /// Chooses the unchecked state; same pattern as the text options.
        /// </summary>
        public void SelectNotChecked(object sender, RoutedEventArgs e)
        {
            FilterType = FilterType.NOTCHECKED;

            FilterTypeToggle.ImageSourcePressed =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_filter_notChecked_press.png",
                                        UriKind.Relative));
            FilterTypeToggle.ImageSourceNormal =
                new BitmapImage(
                    new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_filter_notChecked_enabled.png",
                            UriKind.Relative));
            FilterTypeToggle.ImageSourceMouseOver =
                new BitmapImage(new Uri("/Dorveren.Common.Controls;component/Assets/DataGrid/icn_filter_notChecked_over.png",
                                        UriKind.Relative));
        }

        #endregion
    }
}
