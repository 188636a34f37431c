namespace Torvodex.onVision.ScheduledTasks.ScheduledTasksService {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="ScheduledTaskDefinition", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Schedules")]
    public partial class ScheduledTaskDefinition : ScheduledTask {
        
        private ReportBook BookField;
        
        private ScheduledTaskBookType BookTypeField;
        
        private ScheduledTaskExport ExportField;
        
        private Notification NotificationField;
        
        private ScheduledTaskPrint PrintField;
        
        private ScheduledTaskCronDefinition ScheduleField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public ReportBook Book {
            get {
                return this.BookField;
            }
            set {
                if ((object.ReferenceEquals(this.BookField, value) != true)) {
                    this.BookField = value;
                    this.RaisePropertyChanged("Book");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public ScheduledTaskBookType BookType {
            get {
                return this.BookTypeField;
            }
            set {
                if ((this.BookTypeField.Equals(value) != true)) {
                    this.BookTypeField = value;
                    this.RaisePropertyChanged("BookType");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public ScheduledTaskExport Export {
            get {
                return this.ExportField;
            }
            set {
                if ((object.ReferenceEquals(this.ExportField, value) != true)) {
                    this.ExportField = value;
                    this.RaisePropertyChanged("Export");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public Notification Notification {
            get {
                return this.NotificationField;
            }
            set {
                if ((object.ReferenceEquals(this.NotificationField, value) != true)) {
                    this.NotificationField = value;
                    this.RaisePropertyChanged("Notification");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public ScheduledTaskPrint Print {
            get {
                return this.PrintField;
            }
            set {
                if ((object.ReferenceEquals(this.PrintField, value) != true)) {
                    this.PrintField = value;
                    this.RaisePropertyChanged("Print");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public ScheduledTaskCronDefinition Schedule {
            get {
                return this.ScheduleField;
            }
            set {
                if ((object.ReferenceEquals(this.ScheduleField, value) != true)) {
                    this.ScheduleField = value;
                    this.RaisePropertyChanged("Schedule");
                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="ReportBook", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Books")]
    public class ReportBook : Book {
        
        private System.Collections.ObjectModel.ObservableCollection<PaperSize> AvailablePaperSizesField;
        
        private int BottomMarginField;
        
        private bool CellGridField;
        
        private bool CenterHorizontallyField;
        
        private bool CenterVerticallyField;
        
        private bool ColumnHeadingsField;
        
        private bool ColumnHeadingsOnlyOnFirstPageField;
        
        private BookEditMode EditModeField;
        
        private PageCaption FooterField;
        
        private int FooterMarginField;
        
        private bool GlobalPageNumberingField;
        
        private PageCaption HeaderField;
        
        private int HeaderMarginField;
        
        private bool LandscapeField;
        
        private int LeftMarginField;
        
        private PaperSize PaperSizeField;
        
        private ReportLayoutMode ReportLayoutField;
        
        private System.Collections.ObjectModel.ObservableCollection<BookReport> ReportsField;
        
        private int RightMarginField;
        
        private bool RowHeadingsField;
        
        private bool RowHeadingsOnlyOnFirstPageField;
        
        private ScalingMode ScalingTypeField;
        
        private int ScalingValueField;
        
        private int TopMarginField;
        
        private bool UseDefaultPaperSizeField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Collections.ObjectModel.ObservableCollection<PaperSize> AvailablePaperSizes {
            get {
                return this.AvailablePaperSizesField;
            }
            set {
                if ((object.ReferenceEquals(this.AvailablePaperSizesField, value) != true)) {
                    this.AvailablePaperSizesField = value;
                    this.RaisePropertyChanged("AvailablePaperSizes");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int BottomMargin {
            get {
                return this.BottomMarginField;
            }
            set {
                if ((this.BottomMarginField.Equals(value) != true)) {
                    this.BottomMarginField = value;
                    this.RaisePropertyChanged("BottomMargin");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool CellGrid {
            get {
                return this.CellGridField;
            }
            set {
                if ((this.CellGridField.Equals(value) != true)) {
                    this.CellGridField = value;
                    this.RaisePropertyChanged("CellGrid");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool CenterHorizontally {
            get {
                return this.CenterHorizontallyField;
            }
            set {
                if ((this.CenterHorizontallyField.Equals(value) != true)) {
                    this.CenterHorizontallyField = value;
                    this.RaisePropertyChanged("CenterHorizontally");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool CenterVertically {
            get {
                return this.CenterVerticallyField;
            }
            set {
                if ((this.CenterVerticallyField.Equals(value) != true)) {
                    this.CenterVerticallyField = value;
                    this.RaisePropertyChanged("CenterVertically");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool ColumnHeadings {
            get {
                return this.ColumnHeadingsField;
            }
            set {
                if ((this.ColumnHeadingsField.Equals(value) != true)) {
                    this.ColumnHeadingsField = value;
                    this.RaisePropertyChanged("ColumnHeadings");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool ColumnHeadingsOnlyOnFirstPage {
            get {
                return this.ColumnHeadingsOnlyOnFirstPageField;
            }
            set {
                if ((this.ColumnHeadingsOnlyOnFirstPageField.Equals(value) != true)) {
                    this.ColumnHeadingsOnlyOnFirstPageField = value;
                    this.RaisePropertyChanged("ColumnHeadingsOnlyOnFirstPage");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public BookEditMode EditMode {
            get {
                return this.EditModeField;
            }
            set {
                if ((this.EditModeField.Equals(value) != true)) {
                    this.EditModeField = value;
                    this.RaisePropertyChanged("EditMode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public PageCaption Footer {
            get {
                return this.FooterField;
            }
            set {
                if ((object.ReferenceEquals(this.FooterField, value) != true)) {
                    this.FooterField = value;
                    this.RaisePropertyChanged("Footer");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int FooterMargin {
            get {
                return this.FooterMarginField;
            }
            set {
                if ((this.FooterMarginField.Equals(value) != true)) {
                    this.FooterMarginField = value;
                    this.RaisePropertyChanged("FooterMargin");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool GlobalPageNumbering {
            get {
                return this.GlobalPageNumberingField;
            }
            set {
                if ((this.GlobalPageNumberingField.Equals(value) != true)) {
                    this.GlobalPageNumberingField = value;
                    this.RaisePropertyChanged("GlobalPageNumbering");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public PageCaption Header {
            get {
                return this.HeaderField;
            }
            set {
                if ((object.ReferenceEquals(this.HeaderField, value) != true)) {
                    this.HeaderField = value;
                    this.RaisePropertyChanged("Header");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int HeaderMargin {
            get {
                return this.HeaderMarginField;
            }
            set {
                if ((this.HeaderMarginField.Equals(value) != true)) {
                    this.HeaderMarginField = value;
                    this.RaisePropertyChanged("HeaderMargin");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool Landscape {
            get {
                return this.LandscapeField;
            }
            set {
                if ((this.LandscapeField.Equals(value) != true)) {
                    this.LandscapeField = value;
                    this.RaisePropertyChanged("Landscape");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int LeftMargin {
            get {
                return this.LeftMarginField;
            }
            set {
                if ((this.LeftMarginField.Equals(value) != true)) {
                    this.LeftMarginField = value;
                    this.RaisePropertyChanged("LeftMargin");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public PaperSize PaperSize {
            get {
                return this.PaperSizeField;
            }
            set {
                if ((object.ReferenceEquals(this.PaperSizeField, value) != true)) {
                    this.PaperSizeField = value;
                    this.RaisePropertyChanged("PaperSize");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public ReportLayoutMode ReportLayout {
            get {
                return this.ReportLayoutField;
            }
            set {
                if ((this.ReportLayoutField.Equals(value) != true)) {
                    this.ReportLayoutField = value;
                    this.RaisePropertyChanged("ReportLayout");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Collections.ObjectModel.ObservableCollection<BookReport> Reports {
            get {
                return this.ReportsField;
            }
            set {
                if ((object.ReferenceEquals(this.ReportsField, value) != true)) {
                    this.ReportsField = value;
                    this.RaisePropertyChanged("Reports");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int RightMargin {
            get {
                return this.RightMarginField;
            }
            set {
                if ((this.RightMarginField.Equals(value) != true)) {
                    this.RightMarginField = value;
                    this.RaisePropertyChanged("RightMargin");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool RowHeadings {
            get {
                return this.RowHeadingsField;
            }
            set {
                if ((this.RowHeadingsField.Equals(value) != true)) {
                    this.RowHeadingsField = value;
                    this.RaisePropertyChanged("RowHeadings");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool RowHeadingsOnlyOnFirstPage {
            get {
                return this.RowHeadingsOnlyOnFirstPageField;
            }
            set {
                if ((this.RowHeadingsOnlyOnFirstPageField.Equals(value) != true)) {
                    this.RowHeadingsOnlyOnFirstPageField = value;
                    this.RaisePropertyChanged("RowHeadingsOnlyOnFirstPage");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public ScalingMode ScalingType {
            get {
                return this.ScalingTypeField;
            }
            set {
                if ((this.ScalingTypeField.Equals(value) != true)) {
                    this.ScalingTypeField = value;
                    this.RaisePropertyChanged("ScalingType");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int ScalingValue {
            get {
                return this.ScalingValueField;
            }
            set {
                if ((this.ScalingValueField.Equals(value) != true)) {
                    this.ScalingValueField = value;
                    this.RaisePropertyChanged("ScalingValue");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int TopMargin {
            get {
                return this.TopMarginField;
            }
            set {
                if ((this.TopMarginField.Equals(value) != true)) {
                    this.TopMarginField = value;
                    this.RaisePropertyChanged("TopMargin");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool UseDefaultPaperSize {
            get {
                return this.UseDefaultPaperSizeField;
            }
            set {
                if ((this.UseDefaultPaperSizeField.Equals(value) != true)) {
                    this.UseDefaultPaperSizeField = value;
                    this.RaisePropertyChanged("UseDefaultPaperSize");
                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="BookReport", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Books")]
    public class BookReport : ReportObject {
        
        private bool IsChildField;
        
        private System.Collections.ObjectModel.ObservableCollection<Parameter> ParametersField;
        
        private int PositionField;
        
        private string ReportFileNameField;
        
        private ReportDescriptorType ReportTypeField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool IsChild {
            get {
                return this.IsChildField;
            }
            set {
                if ((this.IsChildField.Equals(value) != true)) {
                    this.IsChildField = value;
                    this.RaisePropertyChanged("IsChild");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Collections.ObjectModel.ObservableCollection<Parameter> Parameters {
            get {
                return this.ParametersField;
            }
            set {
                if ((object.ReferenceEquals(this.ParametersField, value) != true)) {
                    this.ParametersField = value;
                    this.RaisePropertyChanged("Parameters");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int Position {
            get {
                return this.PositionField;
            }
            set {
                if ((this.PositionField.Equals(value) != true)) {
                    this.PositionField = value;
                    this.RaisePropertyChanged("Position");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ReportFileName {
            get {
                return this.ReportFileNameField;
            }
            set {
                if ((object.ReferenceEquals(this.ReportFileNameField, value) != true)) {
                    this.ReportFileNameField = value;
                    this.RaisePropertyChanged("ReportFileName");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public ReportDescriptorType ReportType {
            get {
                return this.ReportTypeField;
            }
            set {
                if ((this.ReportTypeField.Equals(value) != true)) {
                    this.ReportTypeField = value;
                    this.RaisePropertyChanged("ReportType");
                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="PageCaption", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Books")]
    public class PageCaption : System.ComponentModel.INotifyPropertyChanged {
        
        private TextHAlignment AlignmentField;
        
        private Color ColorField;
        
        private bool EnabledField;
        
        private Font FontField;
        
        private string TextField;
        
        private bool UseLineSeparatorField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public TextHAlignment Alignment {
            get {
                return this.AlignmentField;
            }
            set {
                if ((this.AlignmentField.Equals(value) != true)) {
                    this.AlignmentField = value;
                    this.RaisePropertyChanged("Alignment");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public Color Color {
            get {
                return this.ColorField;
            }
            set {
                if ((this.ColorField.Equals(value) != true)) {
                    this.ColorField = value;
                    this.RaisePropertyChanged("Color");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool Enabled {
            get {
                return this.EnabledField;
            }
            set {
                if ((this.EnabledField.Equals(value) != true)) {
                    this.EnabledField = value;
                    this.RaisePropertyChanged("Enabled");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public Font Font {
            get {
                return this.FontField;
            }
            set {
                if ((object.ReferenceEquals(this.FontField, value) != true)) {
                    this.FontField = value;
                    this.RaisePropertyChanged("Font");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Text {
            get {
                return this.TextField;
            }
            set {
                if ((object.ReferenceEquals(this.TextField, value) != true)) {
                    this.TextField = value;
                    this.RaisePropertyChanged("Text");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool UseLineSeparator {
            get {
                return this.UseLineSeparatorField;
            }
            set {
                if ((this.UseLineSeparatorField.Equals(value) != true)) {
                    this.UseLineSeparatorField = value;
                    this.RaisePropertyChanged("UseLineSeparator");
                }
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="Color", Namespace="http://schemas.datacontract.org/2004/07/System.Drawing")]
    public struct Color : System.ComponentModel.INotifyPropertyChanged {
        
        private short knownColorField;
        
        private string nameField;
        
        private short stateField;
        
        private long valueField;
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public short knownColor {
            get {
                return this.knownColorField;
            }
            set {
                if ((this.knownColorField.Equals(value) != true)) {
                    this.knownColorField = value;
                    this.RaisePropertyChanged("knownColor");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string name {
            get {
                return this.nameField;
            }
            set {
                if ((object.ReferenceEquals(this.nameField, value) != true)) {
                    this.nameField = value;
                    this.RaisePropertyChanged("name");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public short state {
            get {
                return this.stateField;
            }
            set {
                if ((this.stateField.Equals(value) != true)) {
                    this.stateField = value;
                    this.RaisePropertyChanged("state");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public long value {
            get {
                return this.valueField;
            }
            set {
                if ((this.valueField.Equals(value) != true)) {
                    this.valueField = value;
                    this.RaisePropertyChanged("value");
                }
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
}
