/*
 * Describes one rule action and renders it three ways: as script text through ActionValue, as a
 * short description, and as an image key. ActionType picks the branch in each, and for field
 * actions ActionProperty decides the form of the assignment.
 */
using System;

namespace SytaZo.Rules
{
    [Serializable]
    public class RuleAction
    {
        private ActionTypes m_ActionType;
        public enum ActionTypes
        {
            MessageBox,
            FieldValue,
        }
        public ActionTypes ActionType { get { return m_ActionType; } set { m_ActionType = value; } }
        private string Quote = "\"";

        /// <summary>
        /// Starts as Value, so a new FieldValue action builds a quoted assignment unless this is
        /// changed to Visible.
        /// </summary>
        private string m_ActionProperty = "Value";
        private string m_Value = "";
        private string m_Field = "";
        public string ActionValue
        {

            get
            {
                string strResult = "";

                // An ActionType value outside the two named members leaves the result empty.
                switch (ActionType)
                {
                    case ActionTypes.MessageBox:
                        strResult = BuildMessageBox();
                        break;
                    case ActionTypes.FieldValue:
                        return BuildFieldValue();
                }
                return strResult;
            }

        }
        public string ActionProperty { get { return m_ActionProperty; } set { m_ActionProperty = value; } }

        /// <summary>
        /// Exposes the double-quote character that BuildFieldValue wraps around text values.
        /// </summary>
        public string ActionDelimeter { get { return Quote; } }

        public string ActionDescription
        {
            get
            {
                string strResult = "";

                switch (ActionType)
                {
                    case ActionTypes.MessageBox:
                        strResult = BuildMessageBoxDescription();
                        break;
                    case ActionTypes.FieldValue:
                        return BuildFieldValueDescription();
                }
                return strResult;
            }

        }
        public string ImageKey
        {

            get
            {
                string strResult = "";

                switch (ActionType)
                {
                    case ActionTypes.MessageBox:
                        strResult = "MsgBox";
                        break;
                    case ActionTypes.FieldValue:
                        return "Field";
                }
                return strResult;
            }

        }

        public string Value { get { return m_Value; } set { m_Value = value; } }
        public string Field { get { return m_Field; } set { m_Field = value; } }
        private string BuildMessageBox()
        {
            // The statement is padded with newlines on both sides, so Value "Hi" yields a
            // MessageBox.Show("Hi") line between two line breaks.
            return Environment.NewLine +
                    "MessageBox.Show(" + Quote + Value + Quote + ")" + Environment.NewLine;

        }
        private string BuildMessageBoxDescription()
        {
            return "Show a Message Box: " + Value;

        }

        private string BuildFieldValue()
        {
            string strRule = "";
            // Only the property names Value and Visible are recognised, matched case-sensitively.
            // Any other name returns an empty string, leaving only the newline that
            // EventRule.Script appends after each action.
            switch (ActionProperty)
            {
                case "Value":
                    // Value assignments are quoted: Field "Name" with Value "Bob" gives
                    // fld.Name.Value="Bob" between newlines.
                    strRule = Environment.NewLine +
                    "fld." + Field + "." + ActionProperty + "=" + ActionDelimeter + Value + ActionDelimeter +
                    Environment.NewLine;
                    break;
                case "Visible":
                    // Visible is written without quotes, so Value is inserted as typed, for
                    // example fld.Name.Visible=False.
                    strRule = Environment.NewLine +
                    "fld." + Field + "." + ActionProperty + "=" + Value +
                    Environment.NewLine;
                    break;
            }
            return strRule;
        }
        private string BuildFieldValueDescription()
        {
            string strResult = "";
            // Uses the same switch as BuildFieldValue, so an unrecognised ActionProperty also
            // gives an empty description.
            switch (ActionProperty)
            {
                case "Value":
                    strResult = "Set a field's value: " + Field + "=" + Value;
                    break;
                case "Visible":
                    return "Set a field visible: " + Field + "=" + Value;
            }
            return strResult;
        }
    }
}
