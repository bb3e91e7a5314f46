/*
 * Tests two readers of the lockdown and format configuration. In the lockdown tests, a temporary
 * XML file is passed to InitLockdownReference, then LoadConfiguration, then GetLockDownStatus for
 * each control's Guid. LockdownConfiguration is static, so state loaded by one test stays for the
 * next; each test therefore queries Guids that only it created. The format test deserializes a
 * fixed format document with XmlSerializer. It then walks the object tree through its selection
 * sets, a named custom control with a frame, and table, list, wide and custom views.
 */
using System;
using System.IO;
using System.Linq;
using System.Xml;
using System.Xml.Serialization;
using Quest.PowerGUI.Configuration;
using Quest.PowerGUI.Configuration.Format;
using Xunit;

namespace CsTests
{
    public class LockdownAndFormatTests
    {
        [Fact]
        public void LockdownFileSetsEachControlsStatus()
        {
            // Four controls, one for each combination of the Enabled and Visible values.
            Guid full = Guid.NewGuid(), visibleOnly = Guid.NewGuid(), enabledOnly = Guid.NewGuid(), none = Guid.NewGuid();
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".xml");
            File.WriteAllText(file, "<?xml version='1.0'?>\n<Body><Items>"
                + Item(visibleOnly, "false", "true") + Item(full, "True", "True") + Item(enabledOnly, " true ", "False") + Item(none, "False", "False")
                + "</Items></Body>");

            LockdownConfiguration.InitLockdownReference(file);
            LockdownConfiguration.LoadConfiguration();

            Assert.Equal(LockdownStatus.Visible | LockdownStatus.Enabled, LockdownConfiguration.GetLockDownStatus(full));
            Assert.Equal(LockdownStatus.Visible, LockdownConfiguration.GetLockDownStatus(visibleOnly));
            // Enabled is true but Visible is false, and the expected status is
            // NotVisibleNotEnabled. So a hidden control is expected to count as disabled as well.
            Assert.Equal(LockdownStatus.NotVisibleNotEnabled, LockdownConfiguration.GetLockDownStatus(enabledOnly));
            Assert.Equal(LockdownStatus.NotVisibleNotEnabled, LockdownConfiguration.GetLockDownStatus(none));
            // A Guid the file does not list is expected to get the default, visible and enabled.
            Assert.Equal(LockdownStatus.Visible | LockdownStatus.Enabled, LockdownConfiguration.GetLockDownStatus(Guid.NewGuid()));
        }

        private static string Item(Guid id, string enabled, string visible)
        {
            // The Guid is written in its default hyphenated form.
            return "<Item Guid='" + id + "'><Enabled>" + enabled + "</Enabled><Visible>" + visible + "</Visible></Item>";
        }

        [Fact]
        public void MissingLockdownFileLeavesTheDefaults()
        {
            // The path names a file that does not exist. LoadConfiguration is expected not to
            // throw and to leave every control at the default status.
            LockdownConfiguration.InitLockdownReference(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".xml"));
            LockdownConfiguration.LoadConfiguration();
            Assert.Equal(LockdownStatus.Visible | LockdownStatus.Enabled, LockdownConfiguration.GetLockDownStatus(Guid.NewGuid()));
        }

        private const string FormatFile = @"<?xml version='1.0' encoding='utf-8'?>
<Configuration>
  <SelectionSets>
    <SelectionSet><Name>Files</Name><TypeNames><TypeName>System.IO.FileInfo</TypeName><TypeName>System.IO.DirectoryInfo</TypeName></TypeNames></SelectionSet>
  </SelectionSets>
  <Controls>
    <Control>
      <Name>Header</Name>
      <CustomControl><CustomEntries><CustomEntry>
        <CustomItem><Frame><LeftIndent>4</LeftIndent><CustomItem><ExpressionBinding><ScriptBlock>$_.Name</ScriptBlock></ExpressionBinding><NewLine /></CustomItem></Frame></CustomItem>
      </CustomEntry></CustomEntries></CustomControl>
    </Control>
  </Controls>
  <ViewDefinitions>
    <View>
      <Name>table</Name>
      <ViewSelectedBy><TypeName>System.IO.FileInfo</TypeName><SelectionSetName>Files</SelectionSetName></ViewSelectedBy>
      <GroupBy><PropertyName>Directory</PropertyName><CustomControlName>Header</CustomControlName></GroupBy>
      <TableControl>
        <TableHeaders><TableColumnHeader><Label>Size</Label><Width>10</Width><Alignment>Right</Alignment></TableColumnHeader><TableColumnHeader /></TableHeaders>
        <TableRowEntries><TableRowEntry><TableColumnItems>
          <TableColumnItem><PropertyName>Length</PropertyName><FormatString>{0:N0}</FormatString></TableColumnItem>
          <TableColumnItem><ScriptBlock>$_.Name</ScriptBlock></TableColumnItem>
        </TableColumnItems></TableRowEntry></TableRowEntries>
      </TableControl>
    </View>
    <View>
      <Name>list</Name>
      <ListControl><ListEntries><ListEntry>
        <EntrySelectedBy><SelectionSetName>Files</SelectionSetName></EntrySelectedBy>
        <ListItems><ListItem><PropertyName>FullName</PropertyName></ListItem></ListItems>
      </ListEntry></ListEntries></ListControl>
    </View>
    <View>
      <Name>wide</Name>
      <WideControl><WideEntries><WideEntry>
        <EntrySelectedBy><TypeName>System.IO.FileInfo</TypeName></EntrySelectedBy>
        <WideItem><PropertyName>Name</PropertyName></WideItem>
      </WideEntry></WideEntries></WideControl>
    </View>
    <View>
      <Name>custom</Name>
      <CustomControl><CustomEntries><CustomEntry>
        <CustomItem><Text AssemblyName='Files' BaseName='Strings' ResourceId='Title' /><NewLine /></CustomItem>
      </CustomEntry></CustomEntries></CustomControl>
    </View>
  </ViewDefinitions>
</Configuration>";

        [Fact]
        public void FormatFileIsReadIntoItsTypes()
        {
            XMLFmtConfiguration format = (XMLFmtConfiguration)new XmlSerializer(typeof(XMLFmtConfiguration)).Deserialize(new StringReader(FormatFile));

            XMLSelectionSet set = (XMLSelectionSet)Assert.Single(format.SelectionSets);
            Assert.Equal("Files", set.Name);
            // The type names come back as objects, so they are compared against an object array.
            Assert.Equal(new object[] { "System.IO.FileInfo", "System.IO.DirectoryInfo" }, set.TypeNames.ToArray());

            XMLControl header = (XMLControl)Assert.Single(format.Controls);
            Assert.Equal("Header", header.Name);
            XMLFrame frame = ((XMLCustomEntry)Assert.Single(header.CustomControl.CustomEntries)).CustomItem.Frame;
            Assert.Equal(4, frame.LeftIndent);
            Assert.Equal("$_.Name", frame.CustomItem.ExpressionBinding.ScriptBlock);
            Assert.NotNull(frame.CustomItem.NewLine);

            XMLView table = (XMLView)format.ViewDefinitions[0];
            Assert.Equal("table", table.Name);
            // Within ViewSelectedBy, a TypeName comes back as a string. A SelectionSetName comes
            // back as an XmlNode array, and the first node's Value is the set's name.
            Assert.Equal("System.IO.FileInfo", table.ViewSelectedBy[0]);
            Assert.Equal("Files", Assert.IsType<XmlNode[]>(table.ViewSelectedBy[1])[0].Value);
            Assert.Equal("Directory", table.GroupBy.PropertyName);
            Assert.Equal("Header", table.GroupBy.CustomControlName);
            // Which control element the view contains decides the runtime type of Control. Here a
            // TableControl gives an XMLTableControl.
            XMLTableControl tableControl = Assert.IsType<XMLTableControl>(table.Control);
            XMLTableColumnHeader size = (XMLTableColumnHeader)tableControl.TableHeaders[0];
            Assert.Equal(new object[] { "Size", 10, "Right" }, new object[] { size.Label, size.Width, size.Alignment });
            // The second header is empty, so its Width keeps the int default of 0.
            Assert.Equal(0, ((XMLTableColumnHeader)tableControl.TableHeaders[1]).Width);
            XMLTableRowEntry row = (XMLTableRowEntry)Assert.Single(tableControl.TableRowEntries);
            Assert.Equal("{0:N0}", ((XMLTableColumnItem)row.TableColumnItems[0]).FormatString);
            Assert.Equal("$_.Name", ((XMLTableColumnItem)row.TableColumnItems[1]).ScriptBlock);

            XMLListEntry listEntry = (XMLListEntry)Assert.Single(Assert.IsType<XMLListControl>(((XMLView)format.ViewDefinitions[1]).Control).ListEntries);
            // An entry selected by a selection set again gives an XmlNode array. The wide entry
            // below, selected by a type name, gives a plain string.
            Assert.Equal("Files", Assert.IsType<XmlNode[]>(listEntry.EntrySelectedBy.SelectedBy)[0].Value);
            Assert.Equal("FullName", ((XMLListItem)Assert.Single(listEntry.ListItems)).PropertyName);

            XMLWideEntry wideEntry = (XMLWideEntry)Assert.Single(Assert.IsType<XMLWideControl>(((XMLView)format.ViewDefinitions[2]).Control).WideEntries);
            Assert.Equal("System.IO.FileInfo", wideEntry.EntrySelectedBy.SelectedBy);
            Assert.Equal("Name", wideEntry.WideItem.PropertyName);

            XMLView custom = (XMLView)format.ViewDefinitions[3];
            XMLText text = ((XMLCustomEntry)Assert.Single(Assert.IsType<XMLCustomControl>(custom.Control).CustomEntries)).CustomItem.Text;
            // The three attributes of the Text element fill the three properties of XMLText.
            Assert.Equal(new[] { "Files", "Strings", "Title" }, new[] { text.AssemblyName, text.BaseName, text.ResourceId });
        }
    }
}
