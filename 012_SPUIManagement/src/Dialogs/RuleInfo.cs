/*
 * Holds one filter rule for display in a list, as a display name and an internal name plus an
 * operator, value, type and relation, with an attached SubRuleInfo that carries the same kind of
 * fields. Of the three RuleInfo constructors, one leaves the sub-rule empty, one copies the
 * sub-rule from a MetadataSubRules object, and one fills both the rule and its sub-rule from the
 * same strings.
 */
using System;
using Pelvera.XPlica.Exporting.Model;

namespace SPUIManagement.Dialogs
{
    public class RuleInfo
    {
        public string DisplayRule;
        public string InternalRule;
        public string RuleOperator;
        public string FieldValue;
        public string FieldType;
        public string Relation;
        public SubRuleInfo SubRule;

        /// <summary>
        /// Only the two names are set; RuleOperator, FieldValue, FieldType, Relation and SubRule
        /// stay null.
        /// </summary>
        public RuleInfo(string displayName, string internalName)
        {
            DisplayRule = displayName;
            InternalRule = internalName;
        }

        public RuleInfo(string displayName, string internalName, MetadataSubRules subRules)
        {
            DisplayRule = displayName;
            InternalRule = internalName;
            // subRules must not be null; its six fields go into SubRule only, so RuleOperator,
            // FieldValue, FieldType and Relation on the rule itself stay null.
            SubRule = new SubRuleInfo(subRules.DisplayName, subRules.InternalName, subRules.Operator, subRules.Value, subRules.Type, subRules.Relation);
        }

        public RuleInfo(string displayName, string internalName, string ruleOperator, string fieldValue, string fieldType, string relationalOperator)
        {
            DisplayRule = displayName;
            InternalRule = internalName;
            RuleOperator = ruleOperator;
            FieldValue = fieldValue;
            FieldType = fieldType;
            Relation = relationalOperator;
            // Relation has already been set from relationalOperator, so the sub-rule ends up with
            // exactly the same six values as the rule.
            SubRule = new SubRuleInfo(displayName, internalName, ruleOperator, fieldValue, fieldType, Relation);
        }

        public override string ToString()
        {
            // Any code that turns the rule into text, such as a combo box showing it as an item,
            // gets the display name.
            return DisplayRule;
        }
    }

    public class SubRuleInfo
    {
        public string DisplayName;
        public string InternalName;
        public string RuleOperator;
        public string Value;
        public string Type;
        public string Relation;
        /// <summary>
        /// Each argument is stored unchanged, with fieldValue going into Value and fieldType into
        /// Type.
        /// </summary>
        public SubRuleInfo(string displayName, string internalName, string ruleOperator, string fieldValue, string fieldType, string relationalOperator)
        {
            DisplayName = displayName;
            InternalName = internalName;
            RuleOperator = ruleOperator;
            Value = fieldValue;
            Type = fieldType;
            Relation = relationalOperator;
        }
    }
}
