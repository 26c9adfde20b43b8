/*
 * Holds the controls that make up one condition row, together with a number, so page code can
 * reach a row's field, operator, value, connector, date and type inputs through one object. Each
 * property is a plain get and set over its own private field, with no checks and no null handling.
 * Nothing in this class creates controls; callers assign them.
 */
namespace SPUIManagement.Dialogs
{
    using System.Windows.Controls;
    using Pelvera.Windows.Application.Components.DatePickers;

    ///**************************************************************************************************
    /// ClassName: RuleInformation
    /// Description:Stores the Rules.
    ///***************************************************************************************************
    public class RuleInformation
    {
        #region Variable
        private ComboBox _propertyValue;
        private TextBox _constantValue;
        private ComboBox _operatorValue;
        private ComboBox _connectorValue;
        private ComboBox _modifiedDateValue;
        private Button _updaterValue;
        private int _count;
        /// <summary>
        /// Typed as DateTimePicker from the imported DatePickers namespace, not as the WPF
        /// DatePicker that the page's own datePicker field uses.
        /// </summary>
        private DateTimePicker _datePicker;
        private ComboBox _fieldType;
        private ComboBox _booleanValue;
        #endregion

        /// <summary>
        /// Sets the same _count that Count reads and writes, so the two are interchangeable ways to
        /// store the number.
        /// </summary>
        public void RowCreator(int count)
        {
            _count = count;
        }

        #region Getter and Setter
        public int Count
        {
            get { return _count; }
            set { _count = value; }
        }
        public ComboBox PropertyValue
        {
            set
            {
                _propertyValue = value;
            }
            get
            {
                return _propertyValue;
            }
        }
        public ComboBox OperatorValue
        {
            set
            {
                _operatorValue = value;
            }
            get
            {
                return _operatorValue;
            }
        }
        public TextBox ConstantValue
        {
            set
            {
                _constantValue = value;
            }
            get
            {
                return _constantValue;
            }
        }
        public ComboBox ConnectorValue
        {
            set
            {
                _connectorValue = value;
            }
            get
            {
                return _connectorValue;
            }
        }
        public Button UpdaterValue
        {
            set
            {
                _updaterValue = value;
            }
            get
            {
                return _updaterValue;
            }
        }
        public DateTimePicker DatePicker
        {
            set
            {
                _datePicker = value;
            }
            get
            {
                return _datePicker;
            }
        }
        public ComboBox ModifiedDateValue
        {
            set
            {
                _modifiedDateValue = value;
            }
            get
            {
                return _modifiedDateValue;
            }
        }
        public ComboBox FieldType
        {
            set
            {
                _fieldType = value;
            }
            get
            {
                return _fieldType;
            }
        }
        public ComboBox BooleanValue
        {
            set
            {
                _booleanValue = value;
            }
            get
            {
                return _booleanValue;
            }
        }
        #endregion
    }
}
