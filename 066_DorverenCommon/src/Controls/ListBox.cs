/*
 * Extends the platform list box with required and optional visual states, an optional drop shadow
 * on a template border, and type-to-select keyboard search. Letter and space keys build a search
 * string. Each key scans the items in a circle from the current match for one whose text, taken
 * from GetItemValue, starts with the string, then selects it and scrolls to it. Repeating the last
 * letter falls back to cycling through later items that match the existing string. Backspace trims
 * the string, Enter clears it, and a timer restarted on each handled key clears it when typing
 * pauses.
 */
namespace Dorveren.Common.Controls
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Input;
    using System.Windows.Media.Effects;
    using System.Windows.Threading;
    using System.Windows.Automation.Peers;

    public class ListBox : System.Windows.Controls.ListBox
    {
        public static readonly DependencyProperty DropShadowVisibilityProperty = 
            DependencyProperty.Register("DropShadowVisibility", typeof(Visibility), typeof(ListBox), new PropertyMetadata(Visibility.Collapsed));

        public static readonly DependencyProperty IsRequiredProperty = 
            DependencyProperty.Register("IsRequired", typeof(bool), typeof(ListBox), new PropertyMetadata(OnIsRequiredChanged));

        /// <summary>
        /// Initial capacity of the search character list; the list still grows past it.
        /// </summary>
        private const int StartingCharacterListSize = 10;

        /// <summary>
        /// Pause between keystrokes after which the timer's Tick clears the search, so typing after
        /// a longer gap starts a new search from the first item.
        /// </summary>
        private static readonly TimeSpan TimeoutTimeSpan = TimeSpan.FromMilliseconds(550);

        public ListBox()
        {
            // Enabling or disabling the control has to move it between Required and
            // DisabledRequired, so the state is recomputed on every IsEnabledChanged.
            this.IsEnabledChanged += delegate { this.UpdateIsRequired(); };

            // Pointing DefaultStyleKey at this type makes the platform look up this type's own
            // default style rather than the base list box style.
            this.DefaultStyleKey = typeof(ListBox);
            // Sets up empty search text, no match and an empty character list before any key
            // arrives; HandleCharacter reads SearchCharacters.Count, which needs a non-null list.
            ClearSearch();
        }

        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();
            UpdateIsRequired();
            
            // The shadow is only added here, so DropShadowVisibility must be set before the
            // template is applied; later changes to it have no effect.
            if (DropShadowVisibility == Visibility.Visible)
            {
                Border border = GetTemplateChild("OutsideBorder") as Border;
                DropShadowEffect shadow = new DropShadowEffect();
                shadow.BlurRadius = 3;
                shadow.Opacity = 0.5;
                shadow.ShadowDepth = 2;
                shadow.Direction = 120;
                border.Effect = shadow;
            }
           }

        private void UpdateIsRequired()
        {
            // Optional takes priority over the enabled state: a control that is not required shows
            // Optional whether it is enabled or not. The transitions are not animated.
            if (!IsRequired)
            {
                VisualStateManager.GoToState(this, "Optional", false);
            }
            else if (!this.IsEnabled)
            {
                VisualStateManager.GoToState(this, "DisabledRequired", false);
            }
            else
            {
               VisualStateManager.GoToState(this, "Required", false);
            }
        }

        public Visibility DropShadowVisibility
        {
            get { return (Visibility)GetValue(DropShadowVisibilityProperty); }
            set { SetValue(DropShadowVisibilityProperty, value); }
        }


        public bool IsRequired
        {
            get { return (bool)GetValue(IsRequiredProperty); }
            set { SetValue(IsRequiredProperty, value); }
        }

        /// <summary>
        /// Gets text in the search string.
        /// </summary>
        private string SearchText { get; set; }

        /// <summary>
        /// Gets list of characters in the search string.
        /// </summary>
        private List<string> SearchCharacters { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether search is initiated.
        /// </summary>
        private bool IsActive { get; set; }

        /// <summary>
        /// Gets index of matched element.
        /// </summary>
        private int MatchedItemIndex { get; set; }
        
        /// <summary>
        /// Gets timer to track time-out period.
        /// </summary>
        private DispatcherTimer TimeoutTracker { get; set; }

        /// <summary>
        /// Clears search timeout counter and restarts it.
        /// </summary>
        private void ResetTimeout()
        {
            // The timer is created lazily because ClearSearch discards it. An existing timer is
            // stopped and started again, so the interval counts from the latest keystroke.
            if (this.TimeoutTracker == null)
            {
                this.TimeoutTracker = new DispatcherTimer();
                this.TimeoutTracker.Interval = TimeoutTimeSpan;
                this.TimeoutTracker.Tick += (s, e) => { this.ClearSearch(); };
            }
            else
            {
                this.TimeoutTracker.Stop();
            }

            this.TimeoutTracker.Start();
        }

        /// <summary>
        /// Clears out search text, empties search characters list.
        /// </summary>
        private void ClearSearch()
        {
            this.IsActive = false;
            this.SearchText = string.Empty;
            this.MatchedItemIndex = -1;

            if (this.SearchCharacters == null)
            {
                this.SearchCharacters = new List<string>(StartingCharacterListSize);
            }
            else
            {
                this.SearchCharacters.Clear();
            }

            if (this.TimeoutTracker != null)
            {
                this.TimeoutTracker.Stop();
            }

            // Dropping the timer means the next ResetTimeout builds a fresh one.
            this.TimeoutTracker = null;
        }

        /// <summary>
        /// Gets the textual value used to match search criteria with items.
        /// </summary>
        /// <param name="item">Item to extract value from.</param>
        /// <returns>Text to match search string with.</returns>
        protected virtual string GetItemValue(object item)
        {
            // Null items are matched against an empty string. Subclasses can override this to
            // search on something other than ToString.
            return item != null ? item.ToString() : string.Empty;
        }

        /// <summary>
        /// Raises key-down, updates search string accordingly.
        /// </summary>
        /// <param name="e">Key-down data.</param>
        protected override void OnKeyDown(System.Windows.Input.KeyEventArgs e)
        {
            switch (e.Key)
            {
                case Key.Enter:
                    this.ClearSearch();
                    break;
                case Key.Back:
                    e.Handled = this.HandleBackspace();
                    break;
                default:
                    var modifiers = Keyboard.Modifiers;
                    // Key names longer than one character, such as digit keys named D0 to D9 or
                    // function keys, are ignored by the search. Letter keys give single-letter
                    // names, and Space is mapped to a blank.
                    string text = e.Key != Key.Space ? e.Key.ToString() : " ";

                    if (text.Length == 1)
                    {
                        e.Handled = this.HandleCharacter(text);
                    }

                    break;
            }

            // The base handler runs even when the search has marked the event handled.
            base.OnKeyDown(e);
        }

        /// <summary>
        /// Handles character recognized.
        /// </summary>
        /// <param name="text">Character to handle.</param>
        /// <returns>Whether event was handled or not.</returns>
        private bool HandleCharacter(string text)
        {
            bool await;
            var itemsSource = Items;
            // An active search continues from the current match; a new search starts at the top.
            var startItemIndex = this.IsActive ? this.MatchedItemIndex : 0;
            // Typing the same letter again, compared without case, lets TryGetPrefixMatch fall
            // back to the next item that matches the existing text.
            var useFallbackMatch = this.SearchCharacters.Count > 0 && string.Compare(this.SearchCharacters[this.SearchCharacters.Count - 1], text, CultureInfo.CurrentCulture, CompareOptions.IgnoreCase) == 0;
            int prefixMatchIndex = this.TryGetPrefixMatch(itemsSource, text, startItemIndex, useFallbackMatch, out await);
            
            if (prefixMatchIndex != -1)
            {
                // Selection only moves when the match is new or is a different item, so
                // re-matching the current item with a longer string leaves it in place.
                if(!this.IsActive || prefixMatchIndex != startItemIndex)
                {
                    object newSelectedItem = itemsSource[prefixMatchIndex];
                    SelectedIndex = prefixMatchIndex;
                    ScrollIntoView(newSelectedItem);
                    MatchedItemIndex = prefixMatchIndex;
                } 
                
                // Only text that produced a real prefix match is kept; a fallback hit cycles
                // through items without lengthening the search. With Apple, Avocado and Banana: A
                // selects Apple and stores A. A second A finds no AA, falls back to Avocado and
                // keeps the text A. A third A passes Banana and wraps back to Apple.
                if (await)
                {
                    this.SearchText += text;
                    this.SearchCharacters.Add(text);
                }
                
                this.IsActive = true;
            }

            if (this.IsActive)
            {
                this.ResetTimeout();
            }

            return prefixMatchIndex != -1;
        }

        /// <summary>
        /// Handles backspace key press.
        /// </summary>
        /// <returns>Whether event was handled or not.</returns>
        private bool HandleBackspace()
        {
            // Backspace only trims an active search. Otherwise it returns false and the base list
            // box gets the key. The selection is left where it is.
            if (this.IsActive && this.SearchCharacters != null && this.SearchCharacters.Count > 0)
            {
                var removePosition = this.SearchCharacters.Count - 1;
                var lastCharacter = this.SearchCharacters[removePosition];
                var oldText = this.SearchText;
                this.SearchCharacters.RemoveAt(removePosition);
                // Cutting by the removed entry's length keeps SearchText equal to the joined
                // characters.
                this.SearchText = oldText.Substring(0, oldText.Length - lastCharacter.Length);
                this.ResetTimeout();
                return true;
            }

            return false;
        }

        /// <summary>
        /// Attempts to locate closest match.
        /// </summary>
        /// <param name="items">Collection of items, to search through.</param>
        /// <param name="text">Text added to existing search criteria.</param>
        /// <param name="startItemIndex">Index to start search from.</param>
        /// <param name="searchForFallbackMatch">Indicates whether use fallback match.</param>
        /// <param name="wasTextUsed">Indicates whether text is used during search.</param>
        /// <returns>Index of item if found.</returns>
        private int TryGetPrefixMatch(ItemCollection items, string text, int startItemIndex, bool searchForFallbackMatch, out bool wasTextUsed)
        {
            wasTextUsed = false;
            var selectedItemIndex = -1;
            var fallbackIndex = -1;
            var totalCount = items.Count;
            if (totalCount == 0)
            {
                return -1;
            }

            string newSearchText = this.SearchText + text;
            if (string.IsNullOrEmpty(newSearchText))
            {
                return -1;
            }

            bool isFirstPass = true;
            StringComparison comparison = StringComparison.CurrentCultureIgnoreCase;

            // The scan is circular: it starts at startItemIndex, wraps to zero at the end and
            // stops on returning to the start, so each item is visited at most once. A start index
            // at or above the count skips the loop and yields -1.
            int i = startItemIndex;
            while (i < totalCount)
            {
                object item = items[i];
                if (item != null)
                {
                    var itemValue = GetItemValue(item);
                    // A match on the extended text ends the scan at once and marks the text as
                    // used.
                    if (itemValue != null && itemValue.StartsWith(newSearchText, comparison))
                    {
                        wasTextUsed = true;
                        selectedItemIndex = i;
                        break;
                    }

                    if (searchForFallbackMatch)
                    {
                        // The first non-null item visited, normally the current match, is never
                        // taken as a fallback, so a repeated letter moves on to the next matching
                        // item.
                        if (isFirstPass || this.SearchText == string.Empty || itemValue == null)
                        {
                            isFirstPass = false;
                        }
                        else if (fallbackIndex == -1 && itemValue.StartsWith(this.SearchText, comparison))
                        {
                            fallbackIndex = i;
                        }
                    }
                }

                i++;
                if(i >= totalCount)
                {
                    i=0;
                }
                //We have parsed the list and returned to the start item
                if(i == startItemIndex)
                {
                    break;
                }
            }

            // The fallback is used only when no item anywhere in the list matches the extended
            // text.
            if (selectedItemIndex == -1)
            {
                if (fallbackIndex != -1)
                {
                    selectedItemIndex = fallbackIndex;
                }
            }

            return selectedItemIndex;
        }

        private static void OnIsRequiredChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            ((ListBox)sender).UpdateIsRequired();
        }

        protected override AutomationPeer OnCreateAutomationPeer()
        {
           // Supplies the platform's standard list box automation peer for this control.
           return new ListBoxAutomationPeer(this);
        }
    }
}
