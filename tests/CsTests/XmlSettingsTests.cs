/*
 * Round-trips command, parameter, filter, script and extension-pair settings objects through
 * XmlSerializer. The tests check both the XML text written and the values read back. RoundTrip
 * gives each test the serialized text, so it can assert on element and attribute names. The script
 * test adds an UnknownNode handler, because the serializer by itself does not read CDATA content
 * back into the object.
 */
using System;
using System.IO;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;
using Quest.PowerGUI.Configuration;
using Quest.PowerGUI.Configuration.XML;
using Xunit;

namespace CsTests
{
    public class XmlSettingsTests
    {
        /// <summary>
        /// Serializes into a StringWriter, returns that text through xml, then deserializes from
        /// the same text, so a property survives only if it is both written and read.
        /// </summary>
        private static T RoundTrip<T>(T value, out string xml)
        {
            XmlSerializer serializer = new XmlSerializer(typeof(T));
            StringWriter writer = new StringWriter();
            serializer.Serialize(writer, value);
            xml = writer.ToString();
            return (T)serializer.Deserialize(new StringReader(xml));
        }

        [Fact]
        public void CommandWithParametersRoundTrips()
        {
            XMLCommandInfo command = new XMLCommandInfo { Name = "Get-Item", NotPrompted = true, BuiltIn = true, Synopsis = "Gets an item", SnapInName = "Core" };
            command.Parameters.Add(new XMLCommandParameter { Name = "Path", Value_ = "C:\\", Type_ = "String", Required = "true", Position = "0" });
            // The single value "dropped" is set before the array of values, and after the round
            // trip Value_ is null and only the array remains.
            XMLCommandParameter include = new XMLCommandParameter { Name = "Include", Value_ = "dropped" };
            include.SetValuesFromStringArray(new[] { "*.txt", "*.log" });
            command.Parameters.Add(include);

            string xml;
            XMLCommandInfo read = RoundTrip(command, out xml);

            Assert.Contains("<parameters>", xml);
            Assert.Equal(new object[] { "Get-Item", true, true, "Gets an item", "Core" },
                new object[] { read.Name, read.NotPrompted, read.BuiltIn, read.Synopsis, read.SnapInName });
            XMLCommandParameter path = (XMLCommandParameter)read.Parameters[0];
            Assert.Equal(new[] { "Path", "C:\\", "String", "true", "0" }, new[] { path.Name, path.Value_, path.Type_, path.Required, path.Position });
            // A parameter that only has Value_ gives null from GetValuesAsStringArray, not an
            // empty array.
            Assert.Null(path.GetValuesAsStringArray());
            XMLCommandParameter readInclude = (XMLCommandParameter)read.Parameters[1];
            Assert.Null(readInclude.Value_);
            Assert.Equal(new[] { "*.txt", "*.log" }, readInclude.GetValuesAsStringArray());

            // An empty array is stored as a null Values_, so "no values" has one form.
            readInclude.SetValuesFromStringArray(new string[0]);
            Assert.Null(readInclude.Values_);
        }

        [Fact]
        public void ParameterTypeNamesTheSwitchTypeOnlyForASetSwitch()
        {
            // Type gives the full switch type name only when Type_ names a switch, matched here in
            // lowercase, and Value_ is "true". Without a value, the stored Type_ comes back
            // unchanged.
            Assert.Equal("System.Management.Automation.SwitchParameter", new XMLCommandParameter { Type_ = "switchparameter", Value_ = "true" }.Type);
            Assert.Equal("SwitchParameter", new XMLCommandParameter { Type_ = "SwitchParameter" }.Type);
            // Setting Type stores the value that Type later returns.
            Assert.Equal("String", new XMLCommandParameter { Type = "String", Value_ = "x" }.Type);
        }

        [Fact]
        public void FilterRoundTripsWithItsValues()
        {
            XMLFilter filter = new XMLFilter { LeftPart = "Status", RightPart = "Running", field = "Status", type = "String", Operator = "eq", Values = new[] { "Running", "Paused" } };
            string xml;
            XMLFilter read = RoundTrip(filter, out xml);

            // LeftPart is written as a lowercase attribute, so a settings file must use
            // "leftpart".
            Assert.Contains("leftpart=\"Status\"", xml);
            Assert.Equal(new[] { "Status", "Running", "Status", "String", "eq" }, new[] { read.LeftPart, read.RightPart, read.field, read.type, read.Operator });
            Assert.Equal(new[] { "Running", "Paused" }, read.Values);
            // As with parameter values, an empty filter value array reads back as null.
            read.Values = new string[0];
            Assert.Null(read.Values);
        }

        [Fact]
        public void ScriptIsWrittenAsCData()
        {
            XMLScript script = new XMLScript();
            // The text has <, ", & and a quoted string, which would be escaped as element text but
            // appear literally inside CDATA.
            script.SetDataAsString("if ($a -lt 2) { \"<done>\" & 1 }");
            XmlSerializer serializer = new XmlSerializer(typeof(XMLScript));
            StringWriter writer = new StringWriter();
            serializer.Serialize(writer, script);
            Assert.Contains("<![CDATA[if ($a -lt 2) { \"<done>\" & 1 }]]>", writer.ToString());

            // The settings reader takes the CDATA, an unknown node to the serializer, into the script.
            serializer.UnknownNode += (sender, e) =>
            {
                // Other unknown nodes, such as stray elements or attributes, are ignored and leave
                // Script unchanged.
                if (e.NodeType == XmlNodeType.CDATA)
                {
                    ((XMLScript)e.ObjectBeingDeserialized).Script = e.Text;
                }
            };
            // The handler is attached before Deserialize runs. Without it, the CDATA text would be
            // skipped and the script would read back empty.
            XMLScript read = (XMLScript)serializer.Deserialize(new StringReader(writer.ToString()));
            Assert.Equal(script.Script, read.GetDataAsString());
        }

        [Fact]
        public void ExtensionPairKeepsItsXmlContent()
        {
            // A fresh Guid makes the ID comparison meaningful, and Content holds arbitrary nested
            // XML with attributes and text.
            XMLExtensionPair pair = new XMLExtensionPair { ID = Guid.NewGuid(), Content = XElement.Parse("<addon version='2'><option name='a'>1</option></addon>") };
            string xml;
            XMLExtensionPair read = RoundTrip(pair, out xml);

            // The Guid is written in its default string form as an attribute named ID.
            Assert.Contains("ID=\"" + pair.ID + "\"", xml);
            Assert.Equal(pair.ID, read.ID);
            // XNode.DeepEquals compares names, attributes and text, so this proves the nested XML
            // content survived, not just that an element exists.
            Assert.True(XNode.DeepEquals(pair.Content, read.Content));
        }
    }
}
