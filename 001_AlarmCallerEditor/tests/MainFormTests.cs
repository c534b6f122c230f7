/*
 * Exercises the main editor form end to end under xUnit: each test builds its own frmMain through
 * TestHelper, reaches private controls and handlers by name, and closes the form at the end.
 * DialogDriver scopes answer the message boxes and keep their texts for the assertions. The tests
 * check the start-up binding, a save and load round trip with broken lines, deleting and clearing
 * with both confirmation answers, refilling the target grid from the card and from a file, and
 * adding targets through the grid's new-row line.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using AlarmCallerEditor;
using Xunit;

public class MainFormTests
{
    [Fact]
    public void StartBindsEightZonesAndTheVoiceChoices()
    {
        frmMain tmpForm = TestHelper.NewMainForm();
        tmpForm.Show();
        DataGridView tmpZones = TestHelper.Field<DataGridView>(tmpForm, "dgvAlarmZone");
        Assert.Equal(8, tmpZones.Rows.Count);
        // The first cell of each zone row holds its number, so the rows must run 1 to 8 in order.
        Assert.Equal(Enumerable.Range(1, 8), tmpZones.Rows.Cast<DataGridViewRow>().Select(r => (int)r.Cells[0].Value));
        DataGridViewComboBoxColumn tmpVoice = TestHelper.Field<DataGridViewComboBoxColumn>(tmpForm, "byVoiceCodeDataGridViewTextBoxColumn");
        Assert.Equal(NotifyTarget.mByVoiceCodeTexts, tmpVoice.Items.Cast<string>());
        Assert.Equal("1.0.0", TestHelper.Field<TextBox>(tmpForm, "txtVersion").Text);
        tmpForm.Close();
    }

    [Fact]
    public void SaveToFileThenLoadFromFileKeepsZonesAndTargetsAndReportsBadLines()
    {
        // A fresh GUID name keeps parallel or repeated runs from sharing a file.
        string tmpPath = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".almc");
        // The assertions below expect the V3 prefix to come back as a voice target with 3 repeats
        // and the name Home.
        frmMain tmpForm = TestHelper.NewMainForm(new NotifyTarget("V3Home", "0912345678"), new NotifyTarget("Office", "0223456789"));
        // A comma inside the text and non-ASCII text must both survive the file round trip.
        tmpForm.mSMSAlarmCallerCfg.mAlarmZones[0].AlarmSMSText = "Door open, back";
        tmpForm.mSMSAlarmCallerCfg.mAlarmZones[7].ResetSMSText = "後門已關閉";
        using (DialogDriver tmpDriver = new DialogDriver())
        {
            tmpForm.SaveToFile(tmpPath);
            // Saving shows exactly one message, and it names the path.
            Assert.Contains(tmpPath, tmpDriver.Messages.Single());
        }
        // Each appended line is malformed in a different way, and the load must report all three
        // in its first message while the good lines still load.
        File.AppendAllText(tmpPath, "\"Zone9\",\"x\",\"y\"\n\"OnlyOneField\"\n\"ZoneX\",\"z\"\n");

        frmMain tmpLoaded = TestHelper.NewMainForm();
        tmpLoaded.Show();
        using (DialogDriver tmpDriver = new DialogDriver())
        {
            tmpLoaded.LoadFromFile(tmpPath);
            Assert.Contains("Zone9", tmpDriver.Messages[0]);
            Assert.Contains("OnlyOneField", tmpDriver.Messages[0]);
            Assert.Contains("ZoneX", tmpDriver.Messages[0]);
        }
        AlarmCallerEditorCfg tmpCfg = tmpLoaded.mSMSAlarmCallerCfg;
        Assert.Equal("Door open, back", tmpCfg.mAlarmZones[0].AlarmSMSText);
        Assert.Equal("後門已關閉", tmpCfg.mAlarmZones[7].ResetSMSText);
        // None of the appended lines may add a target, so the count stays at two.
        Assert.Equal(2, tmpCfg.mNotifyTargets.Count);
        Assert.True(tmpCfg.mNotifyTargets[0].mbByVoice);
        Assert.Equal(3, tmpCfg.mNotifyTargets[0].mVoiceRepeatCount);
        Assert.Equal("Home", tmpCfg.mNotifyTargets[0].PhoneID);
        Assert.Equal("0223456789", tmpCfg.mNotifyTargets[1].PhoneNumber);
        tmpLoaded.Close();
    }

    [Fact]
    public void ClearAllAndTheTargetGridRows()
    {
        frmMain tmpForm = TestHelper.NewMainForm(new NotifyTarget("Home", "0912345678"), new NotifyTarget("Office", "0223456789"));
        AlarmCallerEditorCfg tmpCfg = tmpForm.mSMSAlarmCallerCfg;
        tmpCfg.mAlarmZones[2].AlarmSMSText = "Fire alarm";
        tmpForm.Show();
        // Delete on a selected row goes through the grid's own key handling.
        DataGridView tmpGrid = TestHelper.Field<DataGridView>(tmpForm, "dgvNotifyTarget");
        // Cancel runs first and must keep both rows; only then does OK remove the row, which the
        // count check in the second pass relies on.
        foreach (DialogResult tmpAnswer in new[] { DialogResult.Cancel, DialogResult.OK })
        {
            // Row 1 is Office, which the confirmation message must name.
            tmpGrid.Rows[1].Selected = true;
            using (DialogDriver tmpDriver = new DialogDriver(tmpAnswer))
            {
                TestHelper.Call(tmpGrid, "OnKeyDown", new KeyEventArgs(Keys.Delete));
                Assert.Contains("Office", tmpDriver.Messages.Single());
            }
            Assert.Equal(tmpAnswer == DialogResult.OK ? 1 : 2, tmpCfg.mNotifyTargets.Count);
        }
        Assert.Equal("Home", tmpCfg.mNotifyTargets.Single().PhoneID);

        // OK answers the confirmations of both clear buttons.
        using (new DialogDriver(DialogResult.OK))
        {
            TestHelper.Call(tmpForm, "btnClearAllAlarmZone_Click", null, EventArgs.Empty);
            TestHelper.Call(tmpForm, "btnClearAllNotifyTarget_Click", null, EventArgs.Empty);
        }
        Assert.Equal("", tmpCfg.mAlarmZones[2].AlarmSMSText);
        Assert.Empty(tmpCfg.mNotifyTargets);
        tmpForm.Close();
    }

    [Fact]
    public void ReadAndLoadRefillTheBoundTargetGridAnyNumberOfTimes()
    {
        string tmpPath = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".almc");
        File.WriteAllText(tmpPath, "\"Guard\",\"0933111222\"\n");
        frmMain tmpForm = TestHelper.ShownMainFormOnTheSampleCard();
        DataGridView tmpGrid = TestHelper.Field<DataGridView>(tmpForm, "dgvNotifyTarget");
        string[] tmpCard = { "Home", "Office" }, tmpFile = { "Guard" };
        using (new DialogDriver())
        {
            // Reading the card twice in a row checks that a refill replaces the targets instead of
            // appending, and the file load in between checks a switch of source.
            foreach (string[] tmpExpected in new[] { tmpCard, tmpCard, tmpFile, tmpCard })
            {
                if (tmpExpected == tmpFile) tmpForm.LoadFromFile(tmpPath); else tmpForm.ReadFromSIM();
                Assert.Equal(tmpExpected, tmpForm.mSMSAlarmCallerCfg.mNotifyTargets.Select(t => t.PhoneID));
                // The extra row is the grid's new-row line.
                Assert.Equal(tmpExpected.Length + 1, tmpGrid.Rows.Count);
            }
        }
        tmpForm.Close();
    }

    [Fact]
    public void TargetsTypedIntoTheNewRowLineAreAddedAndAnUntouchedLineAddsNone()
    {
        frmMain tmpForm = TestHelper.ShownMainFormOnTheSampleCard();
        using (new DialogDriver()) tmpForm.ReadFromSIM();
        DataGridView tmpGrid = TestHelper.Field<DataGridView>(tmpForm, "dgvNotifyTarget");
        Func<string[]> tmpTargets = () => tmpForm.mSMSAlarmCallerCfg.mNotifyTargets.Select(t => t.PhoneID + "/" + t.PhoneNumber).ToArray();
        // A click on the new-row line's name cell, the name, Tab, the number and Return, through
        // the grid's own mouse and key handling.
        Action tmpClickNewRowLine = () =>
        {
            // Column 1 is the name cell, and the +5 offsets below land inside it.
            System.Drawing.Rectangle tmpCell = tmpGrid.GetCellDisplayRectangle(1, tmpGrid.NewRowIndex, false);
            TestHelper.Call(tmpGrid, "OnMouseDown", new MouseEventArgs(MouseButtons.Left, 1, tmpCell.X + 5, tmpCell.Y + 5, 0));
            // Lets queued window messages run so the cell is in edit mode before EditingControl is
            // used.
            Application.DoEvents();
        };
        Action<string, string> tmpAdd = (tmpName, tmpNumber) =>
        {
            tmpClickNewRowLine();
            tmpGrid.EditingControl.Text = tmpName;
            TestHelper.Call(tmpGrid, "OnKeyDown", new KeyEventArgs(Keys.Tab));
            tmpGrid.EditingControl.Text = tmpNumber;
            TestHelper.Call(tmpGrid, "OnKeyDown", new KeyEventArgs(Keys.Return));
            Application.DoEvents();
        };

        tmpAdd("Carol", "0944444444");
        tmpAdd("Dave", "0955555555");
        Assert.Equal(new[] { "Home/0912345678", "Office/0223456789", "Carol/0944444444", "Dave/0955555555" }, tmpTargets());
        // Four targets plus the new-row line.
        Assert.Equal(5, tmpGrid.Rows.Count);
        // Adding rows must leave the grid scrolled fully left.
        Assert.Equal(0, tmpGrid.HorizontalScrollingOffset);

        // Into the new-row line and out of the grid, as a click on a button does.
        tmpClickNewRowLine();
        // Leaving from an untouched new-row line must add nothing: four targets and five rows
        // remain.
        TestHelper.Call(tmpGrid, "OnLeave", EventArgs.Empty);
        Assert.Equal(4, tmpTargets().Length);
        Assert.Equal(5, tmpGrid.Rows.Count);

        // Into the empty grid's new-row line after Clear all.
        using (new DialogDriver(DialogResult.OK)) TestHelper.Call(tmpForm, "btnClearAllNotifyTarget_Click", null, EventArgs.Empty);
        // After Clear all, the new-row line is the grid's only row and must still accept a target.
        tmpAdd("Zed", "0966666666");
        Assert.Equal(new[] { "Zed/0966666666" }, tmpTargets());
        tmpForm.Close();
    }
}
