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
        Assert.Equal(Enumerable.Range(1, 8), tmpZones.Rows.Cast<DataGridViewRow>().Select(r => (int)r.Cells[0].Value));
        DataGridViewComboBoxColumn tmpVoice = TestHelper.Field<DataGridViewComboBoxColumn>(tmpForm, "byVoiceCodeDataGridViewTextBoxColumn");
        Assert.Equal(NotifyTarget.mByVoiceCodeTexts, tmpVoice.Items.Cast<string>());
        Assert.Equal("1.0.0", TestHelper.Field<TextBox>(tmpForm, "txtVersion").Text);
        tmpForm.Close();
    }

    [Fact]
    public void SaveToFileThenLoadFromFileKeepsZonesAndTargetsAndReportsBadLines()
    {
        string tmpPath = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".almc");
        frmMain tmpForm = TestHelper.NewMainForm(new NotifyTarget("V3Home", "0912345678"), new NotifyTarget("Office", "0223456789"));
        tmpForm.mSMSAlarmCallerCfg.mAlarmZones[0].AlarmSMSText = "Door open";
        tmpForm.mSMSAlarmCallerCfg.mAlarmZones[7].ResetSMSText = "後門已關閉";
        using (DialogDriver tmpDriver = new DialogDriver())
        {
            tmpForm.SaveToFile(tmpPath);
            Assert.Contains(tmpPath, tmpDriver.Messages.Single());
        }
        File.AppendAllText(tmpPath, "\"Zone9\",\"x\",\"y\"\n\"OnlyOneField\"\n");

        frmMain tmpLoaded = TestHelper.NewMainForm();
        tmpLoaded.Show();
        using (DialogDriver tmpDriver = new DialogDriver())
        {
            tmpLoaded.LoadFromFile(tmpPath);
            Assert.Contains("Zone9", tmpDriver.Messages[0]);
            Assert.Contains("OnlyOneField", tmpDriver.Messages[0]);
        }
        AlarmCallerEditorCfg tmpCfg = tmpLoaded.mSMSAlarmCallerCfg;
        Assert.Equal("Door open", tmpCfg.mAlarmZones[0].AlarmSMSText);
        Assert.Equal("後門已關閉", tmpCfg.mAlarmZones[7].ResetSMSText);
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
        foreach (DialogResult tmpAnswer in new[] { DialogResult.Cancel, DialogResult.OK })
        {
            tmpGrid.Rows[1].Selected = true;
            using (DialogDriver tmpDriver = new DialogDriver(tmpAnswer))
            {
                TestHelper.Call(tmpGrid, "OnKeyDown", new KeyEventArgs(Keys.Delete));
                Assert.Contains("Office", tmpDriver.Messages.Single());
            }
            Assert.Equal(tmpAnswer == DialogResult.OK ? 1 : 2, tmpCfg.mNotifyTargets.Count);
        }
        Assert.Equal("Home", tmpCfg.mNotifyTargets.Single().PhoneID);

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
        TestHelper.UseSampleCard();
        string tmpPath = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".almc");
        File.WriteAllText(tmpPath, "\"Guard\",\"0933111222\"\n");
        Globals.gfrmMain = new frmMain();
        Globals.gfrmMain.LoadFormObj();
        frmMain tmpForm = Globals.gfrmMain;
        tmpForm.Show();
        string tmpMessage;
        Assert.True(tmpForm.mSIMCard.Connect(out tmpMessage));
        DataGridView tmpGrid = TestHelper.Field<DataGridView>(tmpForm, "dgvNotifyTarget");
        string[] tmpCard = { "Home", "Office" }, tmpFile = { "Guard" };
        using (new DialogDriver())
        {
            foreach (string[] tmpExpected in new[] { tmpCard, tmpCard, tmpFile, tmpCard })
            {
                if (tmpExpected == tmpFile) tmpForm.LoadFromFile(tmpPath); else tmpForm.ReadFromSIM();
                Assert.Equal(tmpExpected, tmpForm.mSMSAlarmCallerCfg.mNotifyTargets.Select(t => t.PhoneID));
                Assert.Equal(tmpExpected.Length + 1, tmpGrid.Rows.Count);
            }
        }
        tmpForm.Close();
    }
}
