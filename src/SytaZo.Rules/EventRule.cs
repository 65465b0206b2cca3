/*
 * Holds one rule: the event it is tied to, a list of conditions and a list of actions. Script
 * joins them into one If-Then-End If block, reading each condition's Value and each action's
 * ActionValue.
 */
using System;

using System.Collections.ObjectModel;

namespace SytaZo.Rules
{
    [Serializable]
    public class EventRule
    {
        public enum Event { Click, GotFocus, LostFocus, Validated, ValueChanged }
        /// <summary>
        /// Defaults to ValueChanged until OnEvent is set.
        /// </summary>
        private Event m_Event = Event.ValueChanged;
        private System.Collections.ObjectModel.Collection<RuleAction> m_Actions = new System.Collections.ObjectModel.Collection<RuleAction>();
        private System.Collections.ObjectModel.Collection<RuleCondition> m_Conditions = new System.Collections.ObjectModel.Collection<RuleCondition>();

        public Event OnEvent { get { return m_Event; } set { m_Event = value; } }
        public string Script
        {
            get
            {
                // Condition values are joined with no separator, so any spacing or If keyword must
                // come from each RuleCondition.Value. With no conditions, the action lines are
                // emitted bare, without Then or End If.
                string strScript = "";
                foreach (RuleCondition c in Conditions)
                {
                    strScript += c.Value;
                }

                if (Conditions.Count > 0)
                {
                    strScript += " Then ";
                }
                foreach (RuleAction a in Actions)
                {
                    strScript += a.ActionValue + Environment.NewLine;
                }
                if (Conditions.Count > 0)
                {
                    strScript += "End If";
                }
                return strScript;
            }
        }


        public Collection<RuleAction> Actions { get { return m_Actions; } set { m_Actions = value; } }
        public Collection<RuleCondition> Conditions { get { return m_Conditions; } set { m_Conditions = value; } }


    }
}
