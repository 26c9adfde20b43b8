/*
 * Lets the user tick months for a scheduled task and stores the choice in the first trigger of the
 * settings passed to the constructor. DoDataExchange(true) ticks each month check box whose
 * upper-cased label appears in that trigger's stored month text. DoDataExchange(false) writes the
 * current ticks back as one upper-cased, comma-joined string. Both directions first create a
 * one-trigger list when Triggers is null. The OK handler closes the dialog with a true result only
 * if at least one month is ticked.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using QuanoVex;
using FSUIManagement.NavigatePage;
using System.Resources;

namespace FSUIManagement.Dialogs
{
    /// <summary>
    /// Interaction logic for ScheduleMonthOptionsDialog.xaml
    /// </summary>
    public partial class ScheduleMonthOptionsDialog : Window
    {
        /// <summary>
        /// The leading empty entry puts each month name at its calendar number, so index 1 holds
        /// January's name and index 12 holds December's.
        /// </summary>
        private string[] _monthNames = new string[] { "", GraphicalListResource.Lang.ScheduledMonth_Jan, GraphicalListResource.Lang.ScheduledMonth_Feb, GraphicalListResource.Lang.ScheduledMonth_Mar, GraphicalListResource.Lang.ScheduledMonth_Apr,
       GraphicalListResource.Lang.ScheduledMonth_May, GraphicalListResource.Lang.ScheduledMonth_Jun,GraphicalListResource.Lang.ScheduledMonth_Jul, GraphicalListResource.Lang.ScheduledMonth_Aug, GraphicalListResource.Lang.ScheduledMonth_Sep,
       GraphicalListResource.Lang.ScheduledMonth_Oct, GraphicalListResource.Lang.ScheduledMonth_Nov ,GraphicalListResource.Lang.ScheduledMonth_Dec};
       private QuanoVex.ScheduleTaskSettings _scheduleSettings;
        private string _selectedMonth;
        /// <summary>
        /// UpdateUIControls changes nothing while this is null.
        /// </summary>
        ResourceManager m_resourceManger;

        public ScheduleMonthOptionsDialog()
        {
            InitializeComponent();
        }
        /// <summary>
        /// Settings are stored before InitializeComponent; CheckSelectedMonthList and
        /// DoDataExchange dereference them, so those methods need this constructor.
        /// </summary>
        public ScheduleMonthOptionsDialog(QuanoVex.ScheduleTaskSettings settings)
        {
            this._scheduleSettings = settings;
            InitializeComponent();
               
        }

        /// <summary>
        /// Walks January to December in calendar order, appending each ticked month's resource
        /// name. From the second name on, each name is preceded by a comma with no space. For
        /// example, with March and October ticked the result is the March name, a comma, then the
        /// October name, all upper-cased. With nothing ticked the result is an empty string.
        /// </summary>
        public string SelectMonths()
        {
            string strMonths = string.Empty;

            strMonths += chkMonthJan.IsChecked == true ? (strMonths != string.Empty) ? ", " + GraphicalListResource.Lang.ScheduledMonth_Jan : GraphicalListResource.Lang.ScheduledMonth_Jan : "";
            strMonths += chkMonthFeb.IsChecked == true ? (strMonths != string.Empty) ? "," + GraphicalListResource.Lang.ScheduledMonth_Feb : GraphicalListResource.Lang.ScheduledMonth_Feb : "";
            strMonths += chkMonthMar.IsChecked == true ? (strMonths != string.Empty) ? "," + GraphicalListResource.Lang.ScheduledMonth_Mar : GraphicalListResource.Lang.ScheduledMonth_Mar : "";
            strMonths += chkMonthApr.IsChecked == true ? (strMonths != string.Empty) ? "," + GraphicalListResource.Lang.ScheduledMonth_Apr : GraphicalListResource.Lang.ScheduledMonth_Apr : "";
            strMonths += chkMonthMay.IsChecked == true ? (strMonths != string.Empty) ? "," + GraphicalListResource.Lang.ScheduledMonth_May : GraphicalListResource.Lang.ScheduledMonth_May : "";
            strMonths += chkMonthJun.IsChecked == true ? (strMonths != string.Empty) ? "," + GraphicalListResource.Lang.ScheduledMonth_Jun : GraphicalListResource.Lang.ScheduledMonth_Jun : "";
            strMonths += chkMonthJul.IsChecked == true ? (strMonths != string.Empty) ? "," + GraphicalListResource.Lang.ScheduledMonth_Jul : GraphicalListResource.Lang.ScheduledMonth_Jul : "";
            strMonths += chkMonthAug.IsChecked == true ? (strMonths != string.Empty) ? "," + GraphicalListResource.Lang.ScheduledMonth_Aug : GraphicalListResource.Lang.ScheduledMonth_Aug : "";
            strMonths += chkMonthSep.IsChecked == true ? (strMonths != string.Empty) ? "," + GraphicalListResource.Lang.ScheduledMonth_Sep : GraphicalListResource.Lang.ScheduledMonth_Sep : "";
            strMonths += chkMonthOct.IsChecked == true ? (strMonths != string.Empty) ? "," + GraphicalListResource.Lang.ScheduledMonth_Oct : GraphicalListResource.Lang.ScheduledMonth_Oct : "";
            strMonths += chkMonthNov.IsChecked == true ? (strMonths != string.Empty) ? "," + GraphicalListResource.Lang.ScheduledMonth_Nov : GraphicalListResource.Lang.ScheduledMonth_Nov : "";
            strMonths += chkMonthDec.IsChecked == true ? (strMonths != string.Empty) ? "," + GraphicalListResource.Lang.ScheduledMonth_Dec : GraphicalListResource.Lang.ScheduledMonth_Dec : "";

          // Upper case matters because CheckSelectedMonthList matches upper-cased check-box labels
          // against this stored text with a case-sensitive Contains.
          return strMonths.ToUpper();
        }

        /// <summary>
        /// Reads only Triggers[0]; null or empty stored text leaves every box as it is. Boxes are
        /// only ever set to true here, never cleared. Only direct CheckBox children of the two
        /// month panels are examined, and other children are skipped.
        /// </summary>
        private void CheckSelectedMonthList()
        {
            if (_scheduleSettings.Triggers == null)
            {
                List<ScheduleTrigger> scheduleTriggers = new List<ScheduleTrigger>();
                ScheduleTrigger trigger = new ScheduleTrigger();
                scheduleTriggers.Add(trigger);
                _scheduleSettings.Triggers = scheduleTriggers;
            }

            // After the block above Triggers is non-null, but indexing [0] still requires the list
            // to hold at least one trigger.
            if (_scheduleSettings.Triggers != null)
            {
                string SelectedMonths = _scheduleSettings.Triggers[0].SelectedMonths;
                if (SelectedMonths == null)
                {
                    SelectedMonths = string.Empty;
                }
                if (!string.IsNullOrEmpty(SelectedMonths))
                {
                    foreach (object _element in MonthsPanel1.Children)
                    {
                        if (_element is CheckBox)
                        {
                            CheckBox chkBox = (CheckBox)_element;
                            // A substring test: stored text "JAN,MAR" ticks a box labelled "Mar"
                            // because "MAR" occurs in it. A match therefore depends on the labels
                            // and the stored text using the same language.
                            if (SelectedMonths.Contains(chkBox.Content.ToString().ToUpper()))
                                chkBox.IsChecked = true;
                        }
                    }

                    foreach (object _element in MonthsPanel2.Children)
                    {
                        if (_element is CheckBox)
                        {
                            CheckBox chkBox = (CheckBox)_element;
                            if (SelectedMonths.Contains(chkBox.Content.ToString().ToUpper()))
                                chkBox.IsChecked = true;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns false exactly when no month box is ticked, because SelectMonths then returns an
        /// empty string.
        /// </summary>
        private bool ValidateSelectedMonth()
        {
            bool isMonthDayValid = true;
            if(SelectMonths().Length==0)
            {
                isMonthDayValid = false;
            }
            return isMonthDayValid;
        }


        /// <summary>
        /// Resource keys are the window Name, an underscore, and the check box's Name. For the two
        /// buttons the key is built from the button's current Content instead of its Name. Any
        /// exception is shown in a message box rather than thrown.
        /// </summary>
        private void UpdateUIControls()
        {
            try
            {
                if (m_resourceManger != null)
                {
                    DescriptionTxtBlk.Text = m_resourceManger.GetString("Select_one_or_more_months_from_the_list");
                    chkMonthJan.Content = m_resourceManger.GetString(this.Name + "_" + chkMonthJan.Name);
                    chkMonthFeb.Content = m_resourceManger.GetString(this.Name + "_" + chkMonthFeb.Name);
                    chkMonthMar.Content = m_resourceManger.GetString(this.Name + "_" + chkMonthMar.Name);
                    chkMonthApr.Content = m_resourceManger.GetString(this.Name + "_" + chkMonthApr.Name);
                    chkMonthMay.Content = m_resourceManger.GetString(this.Name + "_" + chkMonthMay.Name);
                    chkMonthJun.Content = m_resourceManger.GetString(this.Name + "_" + chkMonthJun.Name);
                    chkMonthJul.Content = m_resourceManger.GetString(this.Name + "_" + chkMonthJul.Name);
                    chkMonthAug.Content = m_resourceManger.GetString(this.Name + "_" + chkMonthAug.Name);
                    chkMonthSep.Content = m_resourceManger.GetString(this.Name + "_" + chkMonthSep.Name);
                    chkMonthOct.Content = m_resourceManger.GetString(this.Name + "_" + chkMonthOct.Name);
                    chkMonthNov.Content = m_resourceManger.GetString(this.Name + "_" + chkMonthNov.Name);
                    chkMonthDec.Content = m_resourceManger.GetString(this.Name + "_" + chkMonthDec.Name);
                    cmdOK.Content = m_resourceManger.GetString(this.Name + "_" + cmdOK.Content);
                    BtnCancel.Content = m_resourceManger.GetString(this.Name + "_" + BtnCancel.Content);
                    this.Title = m_resourceManger.GetString(this.Name + "_Window");

                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }


        }
        /// <summary>
        /// True loads the stored months into the check boxes and false saves the ticks back. Either
        /// direction reads the check boxes, so it must run after InitializeComponent.
        /// </summary>
        public void DoDataExchange(bool info)
        {

            if (info)
            {
                CheckSelectedMonthList();
            }
            else
            {
                // Guarantees a trigger exists at index 0 before the write below.
                if (_scheduleSettings.Triggers == null)
                {
                    List<ScheduleTrigger> scheduleTriggers = new List<ScheduleTrigger>();
                    ScheduleTrigger trigger = new ScheduleTrigger();
                    scheduleTriggers.Add(trigger);
                    _scheduleSettings.Triggers = scheduleTriggers;
                }
                // Overwrites any earlier month text; with nothing ticked the stored value becomes
                // an empty string.
                _scheduleSettings.Triggers[0].SelectedMonths = SelectMonths();
  
            }
        }

        private void BtnClose_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }

        private void BtnCancel_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }

        private void BtnOK_Click(object sender, RoutedEventArgs e)
        {

        }

        /// <summary>
        /// With nothing ticked the dialog stays open without any message. This handler does not
        /// write the selection into the settings; DoDataExchange(false) does that.
        /// </summary>
        private void cmdOK_Click(object sender, RoutedEventArgs e)
        {
            
            if (ValidateSelectedMonth())
            {
                this.DialogResult = true;
                this.Close(); 
            }
        }
    }
}
