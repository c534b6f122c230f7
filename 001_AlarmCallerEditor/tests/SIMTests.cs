/*
 * Exercises the SIM card layer against a card file named by the SIMCARD_FILE environment variable:
 * connecting, selecting files, the ADN phone book, CHV1 PIN checks, and saving and loading the
 * configuration. Every test but the first calls TestHelper.UseSampleCard, so each starts from a
 * fresh copy of the card file. It then connects a SIMCard and passes its ICard to the SIMUtil and
 * APDUUtil helpers. Tests that open modal dialogs run inside a DialogDriver, which answers message
 * boxes and hands the PIN form to a callback that fills it in and clicks OK or Cancel. Within the
 * PIN tests the steps depend on order, because each wrong PIN lowers the try count that later
 * steps read.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using AlarmCallerEditor;
using Xunit;

public class SIMTests
{
    [Fact]
    public void ConnectReportsNoReaderAndNoCard()
    {
        string tmpMessage;
        // With SIMCARD_FILE unset, Connect is expected to fail with the no-reader message rather
        // than a card error.
        Environment.SetEnvironmentVariable("SIMCARD_FILE", null);
        Assert.False(new SIMCard().Connect(out tmpMessage));
        Assert.Equal(SIMCardResx.strNoSIMCardReader, tmpMessage);
        // A fresh GUID path that is never created gives a reader but no card, so the failure
        // message switches to the no-card one.
        Environment.SetEnvironmentVariable("SIMCARD_FILE", Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")));
        Assert.False(new SIMCard().ConnectAndCheckPINCodeProtection(out tmpMessage));
        Assert.Equal(SIMCardResx.strNoSIMCardInReader, tmpMessage);
    }

    [Fact]
    public void PhoneBookIsWrittenPackedAndReadBack()
    {
        TestHelper.UseSampleCard();
        ICard tmpCard = TestHelper.ConnectedCard().ICard;
        string tmpMessage;
        byte tmpRecordLength;
        int tmpFileSize, tmpMaxRecords;
        // The sample card's phone book has 10 records of 28 bytes, the bounds that the writes
        // below are checked against.
        Assert.True(SIMUtil.SelectADNFile(tmpCard, out tmpRecordLength, out tmpFileSize, out tmpMaxRecords, out tmpMessage));
        Assert.Equal(28, tmpRecordLength);
        Assert.Equal(10, tmpMaxRecords);

        // The middle entry has an empty number, and the read-back shows it is left out: the third
        // entry moves up to record 1 and record 2 stays unused.
        List<IDAndDialingNumber> tmpEntries = new List<IDAndDialingNumber> {
            new IDAndDialingNumber("Anna", "0911111111"), new IDAndDialingNumber("Nobody", ""), new IDAndDialingNumber("林", "0222#333") };
        Assert.True(SIMUtil.WriteADNFile(tmpCard, tmpEntries, out tmpMessage), tmpMessage);
        List<ADN> tmpADNs = SIMUtil.ReadADNs(tmpCard, out tmpMessage);
        Assert.Equal("Anna", tmpADNs[0].ID);
        // The Chinese name and the '#' in the number must survive encoding into a 28-byte record.
        Assert.Equal("林", tmpADNs[1].ID);
        Assert.Equal("0222#333", tmpADNs[1].DialingNumber);
        Assert.False(tmpADNs[2].IsUsed);

        // Eight more entries make 11 against 10 records, and the write is expected to be refused.
        tmpEntries.AddRange(Enumerable.Repeat(new IDAndDialingNumber("x", "1"), 8));
        Assert.False(SIMUtil.WriteADNFile(tmpCard, tmpEntries, out tmpMessage));
    }

    /// <summary>
    /// A reader that fetches the card's response itself: every command answers 90 00.
    /// </summary>
    class ReaderFetchingTheResponse : ICard
    {
        public string[] ListReaders() { return new[] { "reader" }; }
        public void Connect(string tmpReader, SHARE tmpShare, PROTOCOL tmpProtocol) { }
        /// <summary>
        /// Because the select itself answers 90 00 here, the test below shows SelectAndGetResponse
        /// also succeeds when no GET RESPONSE is requested.
        /// </summary>
        public APDUResponse Transmit(APDUCommand tmpCommand) { return new APDUResponse(null, 0x90, 0x00); }
    }

    [Fact]
    public void SelectSucceedsWhetherTheProgramOrTheReaderFetchesTheResponse()
    {
        TestHelper.UseSampleCard();
        APDUResponse tmpSelect, tmpGetResponse;
        string tmpMessage;
        // Against the card file, GET RESPONSE returns the file header; byte 4 of that header is
        // the high byte of the file ID, 7F for TELCOM.
        Assert.True(APDUUtil.SelectAndGetResponse(TestHelper.ConnectedCard().ICard, APDUUtil.FileIDForTELCOM, out tmpSelect, out tmpGetResponse, out tmpMessage), tmpMessage);
        Assert.Equal(0x7F, tmpGetResponse.Data[4]);
        Assert.True(APDUUtil.SelectAndGetResponse(new ReaderFetchingTheResponse(), APDUUtil.FileIDForTELCOM, out tmpSelect, out tmpGetResponse, out tmpMessage), tmpMessage);
    }

    [Fact]
    public void WrongPINCostsATryAndTheRightOneDisablesProtection()
    {
        // The card file starts with CHV1 enabled, PIN 1234 and 3 tries.
        string tmpPath = TestHelper.UseSampleCard(true);
        ICard tmpCard = TestHelper.ConnectedCard().ICard;
        string tmpMessage;
        int tmpTries;
        Assert.True(SIMUtil.IsPINEnabled(tmpCard, out tmpMessage));
        // A wrong PIN uses one of the 3 tries, leaving 2; the correct PIN that follows restores
        // the count to 3.
        Assert.False(SIMUtil.VerifyCHV(tmpCard, 1, "0000", out tmpMessage));
        Assert.True(SIMUtil.GetPINRemainingTryCount(tmpCard, out tmpTries, out tmpMessage));
        Assert.Equal(2, tmpTries);
        Assert.True(SIMUtil.VerifyCHV(tmpCard, 1, "1234", out tmpMessage), tmpMessage);
        SIMUtil.GetPINRemainingTryCount(tmpCard, out tmpTries, out tmpMessage);
        Assert.Equal(3, tmpTries);
        // ChangeCHV with a wrong old PIN fails, and the later steps show the PIN is still 1234.
        Assert.False(SIMUtil.ChangeCHV(tmpCard, 1, "0000", "5678", out tmpMessage));

        APDUResponse tmpResponse;
        // Disabling needs the right PIN; after success, the card file itself records CHV1 as
        // disabled with 3 tries.
        Assert.False(APDUUtil.DisableCHV(tmpCard, 1, "4321", out tmpResponse, out tmpMessage));
        Assert.True(APDUUtil.DisableCHV(tmpCard, 1, "1234", out tmpResponse, out tmpMessage));
        Assert.Contains("CHV1 1234 disabled 3", File.ReadAllText(tmpPath));
        // EnableCHV with a wrong PIN fails, so a fresh connection still sees protection off.
        Assert.False(APDUUtil.EnableCHV(tmpCard, 1, "4321", out tmpResponse, out tmpMessage));
        Assert.False(SIMUtil.IsPINEnabled(TestHelper.ConnectedCard().ICard, out tmpMessage));
    }

    [Fact]
    public void ConnectAsksToDisableProtectionUntilTheRightPIN()
    {
        string tmpPath = TestHelper.UseSampleCard(true);
        string tmpMessage, tmpTip = null;
        // The question whether to disable protection is answered Yes; the PIN form that follows
        // gets 9999 first, whose error tip is kept, and then 1234.
        using (DialogDriver tmpDriver = new DialogDriver(DialogResult.Yes, tmpForm =>
        {
            TextBox tmpPIN = TestHelper.Field<TextBox>(tmpForm, "txtPINCode");
            tmpPIN.Text = "9999";
            TestHelper.Call(tmpForm, "btnOK_Click", null, EventArgs.Empty);
            tmpTip = TestHelper.Field<Label>(tmpForm, "lblTip").Text;
            tmpPIN.Text = "1234";
            TestHelper.Call(tmpForm, "btnOK_Click", null, EventArgs.Empty);
        }))
        {
            Assert.True(new SIMCard().ConnectAndCheckPINCodeProtection(out tmpMessage), tmpMessage);
            // Only one message box appears, and it quotes 3 tries because the wrong PIN is typed
            // only after it.
            Assert.Equal(string.Format(SIMCardResx.strAskForDisablePINProtectionText, 3), tmpDriver.Messages.Single());
        }
        // The wrong PIN leaves 2 tries, which the tip reports.
        Assert.Equal(string.Format(frmMainResx.strPINCodeError, 2), tmpTip);
        Assert.Contains("CHV1 1234 disabled 3", File.ReadAllText(tmpPath));

        // On a fresh protected card, answering No keeps protection on, and connecting fails with
        // the protected-card message.
        TestHelper.UseSampleCard(true);
        using (new DialogDriver(DialogResult.No))
            Assert.False(new SIMCard().ConnectAndCheckPINCodeProtection(out tmpMessage));
        Assert.Equal(SIMCardResx.strPINCodeProtectedSIMCard, tmpMessage);
    }

    [Fact]
    public void BlockedCardIsReportedWithoutAsking()
    {
        TestHelper.UseSampleCard(true);
        ICard tmpCard = TestHelper.ConnectedCard().ICard;
        string tmpMessage;
        // Three wrong PINs use up every try, after which even 1234 is refused.
        for (int i = 0; i < 3; i++) SIMUtil.VerifyCHV(tmpCard, 1, "0000", out tmpMessage);
        Assert.False(SIMUtil.VerifyCHV(tmpCard, 1, "1234", out tmpMessage));
        // No DialogDriver runs here, so a dialog would wait for input; the blocked card must be
        // reported without asking.
        Assert.False(new SIMCard().ConnectAndCheckPINCodeProtection(out tmpMessage));
        Assert.Equal(SIMCardResx.strSIMBlocked, tmpMessage);
    }

    [Fact]
    public void IMSIReadAsksForThePINUntilItVerifies()
    {
        TestHelper.UseSampleCard(true);
        ICard tmpCard = TestHelper.ConnectedCard().ICard;
        List<string> tmpTips = new List<string>();
        string tmpMessage;
        using (new DialogDriver(tmpHandler: tmpForm =>
        {
            tmpTips.Add(TestHelper.Field<Label>(tmpForm, "lblTip").Text);
            // The first PIN form gets a wrong PIN and the second the right one, so two forms open
            // and both tips are collected.
            TestHelper.Field<TextBox>(tmpForm, "txtPINCode").Text = tmpTips.Count == 1 ? "5555" : "1234";
            TestHelper.Call(tmpForm, "btnOK_Click", null, EventArgs.Empty);
        }))
        {
            Assert.True(frmMain.ReadIMSIAndVerifyPIN(tmpCard, out tmpMessage), tmpMessage);
        }
        // The first tip is empty; the second equals strPINCodeError unformatted, whereas the
        // connect flow fills in the try count.
        Assert.Equal(new[] { "", frmMainResx.strPINCodeError }, tmpTips);

        // Cancelling the PIN form makes the read fail on a newly connected card.
        using (new DialogDriver(tmpHandler: tmpForm => TestHelper.Call(tmpForm, "btnCancel_Click", null, EventArgs.Empty)))
            Assert.False(frmMain.ReadIMSIAndVerifyPIN(TestHelper.ConnectedCard().ICard, out tmpMessage));
    }

    [Fact]
    public void ConfigurationSavesTargetsAndZonesToTheCard()
    {
        TestHelper.UseSampleCard();
        ICard tmpCard = TestHelper.ConnectedCard().ICard;
        AlarmCallerEditorCfg tmpCfg = new AlarmCallerEditorCfg();
        // The leading V7 comes back as voice with 7 repeats and is stripped from PhoneID.
        tmpCfg.mNotifyTargets.Add(new NotifyTarget("V7Guard", "0933444555"));
        // A name without that prefix reads back with voice off.
        tmpCfg.mNotifyTargets.Add(new NotifyTarget("家", "0222333444"));
        tmpCfg.mAlarmZones[1].AlarmSMSText = "Smoke detected";
        tmpCfg.mAlarmZones[5].ResetSMSText = "煙霧已清除";
        string tmpMessage;
        Assert.True(tmpCfg.SaveNotifyTargets(tmpCard, out tmpMessage), tmpMessage);
        Assert.True(tmpCfg.SaveSMS(tmpCard));

        AlarmCallerEditorCfg tmpRead = new AlarmCallerEditorCfg();
        tmpRead.LoadADN(SIMUtil.ReadADNs(tmpCard, out tmpMessage));
        tmpRead.LoadSMS(SIMUtil.ReadSMSes(tmpCard, out tmpMessage));
        Assert.Equal(new[] { "Guard", "家" }, tmpRead.mNotifyTargets.Select(t => t.PhoneID));
        Assert.True(tmpRead.mNotifyTargets[0].mbByVoice);
        Assert.Equal(7, tmpRead.mNotifyTargets[0].mVoiceRepeatCount);
        Assert.False(tmpRead.mNotifyTargets[1].mbByVoice);
        Assert.Equal("Smoke detected", tmpRead.mAlarmZones[1].AlarmSMSText);
        Assert.Equal("煙霧已清除", tmpRead.mAlarmZones[5].ResetSMSText);
        // A zone never given text reads back as null, not as an empty string.
        Assert.Null(tmpRead.mAlarmZones[0].AlarmSMSText);

        // Nine more targets make 11 against 10 phone-book records, so saving fails, and the
        // message quotes both counts.
        for (int i = 0; i < 9; i++) tmpCfg.mNotifyTargets.Add(new NotifyTarget("N" + i, "0900000000"));
        Assert.False(tmpCfg.SaveNotifyTargets(tmpCard, out tmpMessage));
        Assert.Equal(string.Format(AlarmCallerEditorCfgResx.strSaveNotifyTargetsFailedTheNumberOfContactsExceedsPhonebookCapacityInTheSIMCard, 11, 10), tmpMessage);
        // With no card the save returns false instead of throwing.
        Assert.False(tmpCfg.SaveNotifyTargets(null, out tmpMessage));
    }
}
