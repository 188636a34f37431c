using System.Windows.Controls;
using Microsoft.Practices.Prism.Commands;
namespace Dorveren.Common.Controls.CommandBehavior
{
    /// <summary>
    /// This class provides a CommandBehavior which  can be attached to the DataGrid.SelectionChanged event
    /// </summary>
    public class SelectionChangedBehavior : CommandBehaviorBase<DataGrid>
    {
        public SelectionChangedBehavior(DataGrid targetObject)
            : base(targetObject)
        {
            targetObject.SelectionChanged += OnSelectionChanged;
        }

        private void OnSelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // The selection event args are ignored. The command receives whatever CommandParameter
            // was last set through the attached property, or null.
            ExecuteCommand();
        }
    }
}
