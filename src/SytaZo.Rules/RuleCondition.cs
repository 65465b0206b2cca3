using System;

namespace SytaZo.Rules
{
    /// <summary>
    /// One condition of a rule. Value is its script text; EventRule.Script joins the values as
    /// they are.
    /// </summary>
    [Serializable]
    public class RuleCondition
    {
        private string m_Value = "";

        public string Value { get { return m_Value; } set { m_Value = value; } }
    }
}
