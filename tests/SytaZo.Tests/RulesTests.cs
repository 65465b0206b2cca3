/*
 * These tests check the script text EventRule builds from its conditions and actions, and the
 * strings RuleAction derives from its type and property. Expected strings use Environment.NewLine,
 * so they match on every platform.
 */
using System;
using SytaZo.Rules;
using Xunit;

namespace SytaZo.Tests
{
    public class RulesTests
    {
        static readonly string NL = Environment.NewLine;

        [Fact]
        public void ScriptWrapsActionsInTheJoinedConditions()
        {
            var rule = new EventRule();
            rule.Conditions.Add(new RuleCondition { Value = "If fld.Age.Value > 17" });
            rule.Conditions.Add(new RuleCondition { Value = " And fld.Age.Value < 65" });
            rule.Actions.Add(new RuleAction { ActionType = RuleAction.ActionTypes.MessageBox, Value = "Adult" });
            rule.Actions.Add(new RuleAction { ActionType = RuleAction.ActionTypes.FieldValue, Field = "Name", Value = "Bob" });

            // The two condition values are joined as they are, followed by " Then ". Each action
            // adds NL, its code and NL, and the rule adds one more NL after each action. "End If"
            // closes the script.
            Assert.Equal("If fld.Age.Value > 17 And fld.Age.Value < 65 Then "
                + NL + "MessageBox.Show(\"Adult\")" + NL + NL
                + NL + "fld.Name.Value=\"Bob\"" + NL + NL
                + "End If", rule.Script);
            // A new rule fires on ValueChanged unless set otherwise.
            Assert.Equal(EventRule.Event.ValueChanged, rule.OnEvent);
        }

        [Fact]
        public void WithoutConditionsTheActionsStandAlone()
        {
            var rule = new EventRule();
            rule.Actions.Add(new RuleAction { ActionType = RuleAction.ActionTypes.MessageBox, Value = "Hi" });
            // With no conditions there is no If or End If, only the action's lines.
            Assert.Equal(NL + "MessageBox.Show(\"Hi\")" + NL + NL, rule.Script);
        }

        [Fact]
        public void ActionTextDescriptionAndImageKeyFollowTypeAndProperty()
        {
            var visible = new RuleAction { ActionType = RuleAction.ActionTypes.FieldValue, ActionProperty = "Visible", Field = "Name", Value = "False" };
            // With the Visible property the value is written bare, False. A plain FieldValue
            // quotes it, as in fld.Name.Value="Bob".
            Assert.Equal(NL + "fld.Name.Visible=False" + NL, visible.ActionValue);
            Assert.Equal("Set a field visible: Name=False", visible.ActionDescription);
            Assert.Equal("Field", visible.ImageKey);

            var box = new RuleAction { ActionType = RuleAction.ActionTypes.MessageBox, Value = "Hi" };
            Assert.Equal("Show a Message Box: Hi", box.ActionDescription);
            Assert.Equal("MsgBox", box.ImageKey);

            // The property "visible" in lower case gives empty strings, so the property name must
            // match "Visible" exactly, case included.
            var unknown = new RuleAction { ActionType = RuleAction.ActionTypes.FieldValue, ActionProperty = "visible", Field = "Name", Value = "x" };
            Assert.Equal("", unknown.ActionValue);
            Assert.Equal("", unknown.ActionDescription);
        }
    }
}
