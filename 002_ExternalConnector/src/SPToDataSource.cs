using System.ComponentModel;
using System.Data.Sql;
using System.Data.SqlClient;
using System.Data.OleDb;
using System.Windows.Forms;
using Microsoft.SharePoint.Client;
using Microsoft.VisualBasic.FileIO;
using System.Xml.XPath;
using System.ServiceModel;
using System.ServiceModel.Dispatcher;
using System.Management.Automation;
using Microsoft.Exchange.WebServices;
using Exm = ExchangeMailExtractor;
using System.DirectoryServices;

namespace ExternalConnector
{
    public partial class SPToDataSource : System.Windows.Forms.Form
    {
        #region Component Designer generated code

        private System.Windows.Forms.Panel headerPanel;
        private System.Windows.Forms.Panel bottomPanel;
        private System.Windows.Forms.PictureBox headerPictureBox;
        private System.Windows.Forms.Label headerTitleLabel;
        private System.Windows.Forms.Label headerDescriptionLabel;
        private System.Windows.Forms.TabPage sourceTabPage;
        private System.Windows.Forms.TabPage destinationTabPage;
        private System.Windows.Forms.Panel buttonPanel;
        private System.Windows.Forms.Button backButton;
        private System.Windows.Forms.Button nextButton;
        private System.Windows.Forms.Button cancelButton;
        private System.Windows.Forms.Button finishButton;
        private WizardTabControl wizardTabControl;
        private System.Windows.Forms.ComboBox siteUrlComboBox;
        private System.Windows.Forms.Label siteUrlLabel;
        private System.Windows.Forms.Button connectButton;
        private System.Windows.Forms.TextBox userNameTextBox;
        private System.Windows.Forms.Label userNameLabel;
        private System.Windows.Forms.ComboBox authTypeComboBox;
        private System.Windows.Forms.Label authTypeLabel;
        private System.Windows.Forms.TextBox passwordTextBox;
        private System.Windows.Forms.Label passwordLabel;
        private System.Windows.Forms.GroupBox listGroupBox;
        private System.Windows.Forms.ComboBox listComboBox;
        private System.Windows.Forms.GroupBox dataSourceGroupBox;
        private System.Windows.Forms.Label dataSourceTypeLabel;
        private System.Windows.Forms.ComboBox dataSourceTypeComboBox;
        private System.Windows.Forms.Label serverLabel;
        private System.Windows.Forms.ComboBox serverComboBox;
        private System.Windows.Forms.Button testConnectionButton;
        private System.Windows.Forms.Label databaseLabel;
        private System.Windows.Forms.TextBox tableNameTextBox;
        private System.Windows.Forms.Label tableNameLabel;
        private System.Windows.Forms.Label dataSourceInfoLabel;
        private System.Windows.Forms.TabPage mappingTabPage;
        private OneClickDataGrid mappingGrid;
        private System.Windows.Forms.Panel mappingPanel;
        private System.Windows.Forms.Label mappingInfoLabel;
        private System.Windows.Forms.CheckBox selectAllCheckBox;
        private System.Windows.Forms.Label mappingLabel;
        private System.Windows.Forms.TabPage scheduleTabPage;
        private System.Windows.Forms.GroupBox runModeGroupBox;
        private System.Windows.Forms.RadioButton runNowRadioButton;
        private System.Windows.Forms.RadioButton scheduleRadioButton;
        private System.Windows.Forms.GroupBox scheduleGroupBox;
        private System.Windows.Forms.Panel schedulePanel;
        internal System.Windows.Forms.GroupBox dailyGroupBox;
        internal System.Windows.Forms.NumericUpDown dailyIntervalNumericUpDown;
        internal System.Windows.Forms.Label dailyEveryLabel;
        internal System.Windows.Forms.Label dailyDaysLabel;
        internal System.Windows.Forms.GroupBox oneTimeGroupBox;
        internal System.Windows.Forms.Label oneTimeDateLabel;
        internal System.Windows.Forms.DateTimePicker oneTimeDateTimePicker;
        internal System.Windows.Forms.GroupBox weeklyGroupBox;
        internal System.Windows.Forms.NumericUpDown weeklyIntervalNumericUpDown;
        internal System.Windows.Forms.CheckBox saturdayCheckBox;
        internal System.Windows.Forms.CheckBox fridayCheckBox;
        internal System.Windows.Forms.CheckBox thursdayCheckBox;
        internal System.Windows.Forms.CheckBox wednesdayCheckBox;
        internal System.Windows.Forms.CheckBox tuesdayCheckBox;
        internal System.Windows.Forms.CheckBox mondayCheckBox;
        internal System.Windows.Forms.CheckBox sundayCheckBox;
        internal System.Windows.Forms.Label weeklyEveryLabel;
        internal System.Windows.Forms.Label weeklyWeeksLabel;
        internal System.Windows.Forms.GroupBox monthlyGroupBox;
        internal System.Windows.Forms.Button selectMonthsButton;
        internal System.Windows.Forms.RadioButton monthlyDayRadioButton;
        internal System.Windows.Forms.RadioButton monthlyTheRadioButton;
        internal System.Windows.Forms.ComboBox monthlyWeekComboBox;
        internal System.Windows.Forms.Label monthlyDayLabel;
        internal System.Windows.Forms.Label monthlyOfLabel;
        internal System.Windows.Forms.NumericUpDown monthlyDayNumericUpDown;
        internal System.Windows.Forms.ComboBox monthlyWeekdayComboBox;
        internal System.Windows.Forms.GroupBox hourlyGroupBox;
        internal System.Windows.Forms.NumericUpDown hourlyIntervalNumericUpDown;
        internal System.Windows.Forms.Label hourlyEveryLabel;
        internal System.Windows.Forms.Label hourlyHoursLabel;
        private System.Windows.Forms.DateTimePicker startTimeDateTimePicker;
        private System.Windows.Forms.Label startTimeLabel;
        private System.Windows.Forms.ComboBox frequencyComboBox;
        private System.Windows.Forms.Label frequencyLabel;
        private System.Windows.Forms.GroupBox runAsGroupBox;
        private System.Windows.Forms.Label runAsUserLabel;
        private System.Windows.Forms.Label runAsPasswordLabel;
        private System.Windows.Forms.Label runAsConfirmPasswordLabel;
        private System.Windows.Forms.TextBox runAsUserTextBox;
        private System.Windows.Forms.TextBox runAsPasswordTextBox;
        private System.Windows.Forms.TextBox runAsConfirmPasswordTextBox;
        private System.Windows.Forms.Label taskNameLabel;
        private System.Windows.Forms.GroupBox sqlServerGroupBox;
        private System.Windows.Forms.ComboBox sqlServerComboBox;
        private System.Windows.Forms.Label sqlServerLabel;
        private System.Windows.Forms.GroupBox sqlAuthenticationGroupBox;
        private System.Windows.Forms.Button refreshDatabasesButton;
        private System.Windows.Forms.ComboBox databaseComboBox;
        private System.Windows.Forms.TextBox sqlPasswordTextBox;
        private System.Windows.Forms.Label sqlPasswordLabel;
        private System.Windows.Forms.Label sqlUserNameLabel;
        private System.Windows.Forms.RadioButton sqlAuthRadioButton;
        private System.Windows.Forms.RadioButton windowsAuthRadioButton;
        private System.Windows.Forms.ComboBox sqlUserNameComboBox;
        private System.Windows.Forms.Label sqlDatabaseLabel;
        private System.Windows.Forms.Button browseButton;
        private System.ComponentModel.BackgroundWorker backgroundWorker;
        private System.Windows.Forms.Panel progressPanel;
        private System.Windows.Forms.Label progressLabel;
        private System.Windows.Forms.ProgressBar progressBar;
        private System.Windows.Forms.SaveFileDialog saveFileDialog;
        private System.Windows.Forms.Button saveButton;
        private System.Windows.Forms.ToolTip toolTip;
        private System.Windows.Forms.Button helpButton;
        private System.Windows.Forms.Button previewButton;
        private System.Windows.Forms.OpenFileDialog openFileDialog;
        private System.Windows.Forms.TabPage optionsTabPage;
        private System.Windows.Forms.Label optionsLabel;
        private System.Windows.Forms.CheckBox includeHeaderCheckBox;
        private System.Windows.Forms.CheckBox overwriteCheckBox;
        private System.Windows.Forms.CheckBox createTableCheckBox;
        private System.Windows.Forms.TextBox logFolderTextBox;
        private System.Windows.Forms.Label logFolderLabel;

        //Form overrides dispose to clean up the component list.
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion

        private string siteUrl;
        private PublishAuthTypes authType;
        private string userName;
        private string password;
        private string listName;
        private string connectionString;
        private bool isScheduled;
        private string tableName;
        private int itemCount;
        private string settingsFile;
        private string errorMessage;
        private GetXmlDetails xmlDetails;
        private string domain;
        private bool isCancelled;
        private string taskName;
    }
}
