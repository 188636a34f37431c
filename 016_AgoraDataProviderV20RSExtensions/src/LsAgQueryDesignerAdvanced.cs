namespace Agora.DataProvider.V20.RSExtensions
{
    using System.Windows.Forms;

    public partial class LsAgQueryDesignerAdvanced : UserControl
    {
    }
}
