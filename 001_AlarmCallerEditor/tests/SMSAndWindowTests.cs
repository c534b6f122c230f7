/*
 * Checks the SMS record codec and the windows that drive the card. RoundTrip builds an SMS-SUBMIT
 * record with MakeSubmit and decodes the raw bytes through a new SMS, so each text case tests both
 * directions; DeliverRecordDecodes covers a received message from a hand-built record. The window
 * tests get frmMain from TestHelper.NewMainForm and connect its SIMCard to a fresh card file. They
 * use DialogDriver to collect every message box, so asserting on Messages checks both which
 * prompts appear and in what order. frmAPDUShell is fed raw hex commands and checked through its
 * output text box.
 */
using System;
using System.Linq;
using System.IO;
using System.Windows.Forms;
using AlarmCallerEditor;
using Xunit;

public class SMSAndWindowTests
{
    /// <summary>
    /// The encoded record must fill the requested length exactly, 176 bytes by default, and start
    /// with status 0x07, the GSM value for a mobile-originated message still to be sent.
    /// </summary>
    private static string RoundTrip(string tmpText, int tmpRecordLength = 176)
    {
        SMS tmpSMS = new SMS();
        string tmpMessage;
        Assert.True(tmpSMS.MakeSubmit(SMSStatus.MobileToBeSend, tmpText, true, "", tmpRecordLength, out tmpMessage), tmpMessage);
        Assert.Equal(tmpRecordLength, tmpSMS.RawData.Length);
        Assert.Equal(0x07, tmpSMS.RawData[0]);
        return new SMS(tmpSMS.RawData).Text;
    }

    [Fact]
    public void SubmitRecordsRoundTripInSevenBitAndUCS2()
    {
        Assert.Equal("A3Door open", RoundTrip("A3Door open"));
        // Braces and brackets use the escape table of the GSM 7-bit alphabet, and '@' and '$' sit
        // at other codes than in ASCII; all must come back unchanged.
        Assert.Equal("R1 {price} @ 5$ [ok]", RoundTrip("R1 {price} @ 5$ [ok]"));
        byte[] tmpSeptets;
        // The '[' becomes escape 1B followed by 3C, '_' becomes 11, and 'a' stays 61, so an
        // escaped character costs two septets.
        SIMUtil.ASCIIToGSMBytes(new[] { (byte)'[', (byte)'_', (byte)'a' }, out tmpSeptets);
        Assert.Equal(new byte[] { 0x1B, 0x3C, 0x11, 0x61 }, tmpSeptets);
        // Seventy Chinese characters fill the 140-byte UCS2 limit exactly; one more is refused
        // below.
        string tmpChinese = string.Concat(Enumerable.Repeat("警報區門已開啟", 10));
        Assert.Equal(tmpChinese, RoundTrip(tmpChinese));
        // 160 characters is the 7-bit limit: 160 × 7 bits = 140 bytes.
        string tmpLongest = new string('x', 160);
        Assert.Equal(tmpLongest, RoundTrip(tmpLongest));

        string tmpMessage;
        Assert.False(new SMS().MakeSubmit(SMSStatus.MobileToBeSend, tmpLongest + "x", true, "", 176, out tmpMessage));
        Assert.False(new SMS().MakeSubmit(SMSStatus.MobileToBeSend, tmpChinese + "警", true, "", 176, out tmpMessage));
        // A 100-byte record is too short for the 160-character text, so MakeSubmit fails even
        // though the text alone is within limits.
        Assert.False(new SMS().MakeSubmit(SMSStatus.MobileToBeSend, tmpLongest, true, "", 100, out tmpMessage));
    }

    [Fact]
    public void DeliverRecordDecodes()
    {
        // Status 01 (read), service centre 886935874443, SMS-DELIVER from 0912345678, PID 00,
        // DCS 00, time stamp, UDL 5, "hello" packed in 7 bits.
        byte[] tmpRecord = new byte[176];
        for (int i = 0; i < tmpRecord.Length; i++) tmpRecord[i] = 0xFF;
        byte[] tmpData = {
            0x01, 0x07, 0x91, 0x88, 0x96, 0x53, 0x78, 0x44, 0x34, 0x04, 0x0A, 0x81, 0x90, 0x21, 0x43, 0x65, 0x87,
            0x00, 0x00, 0x42, 0x60, 0x31, 0x21, 0x43, 0x65, 0x20, 0x05, 0xE8, 0x32, 0x9B, 0xFD, 0x06 };
        Array.Copy(tmpData, tmpRecord, tmpData.Length);
        Assert.Equal("hello", new SMS(tmpRecord).Text);
        // Under GSM, status 00 marks the record as free, so its text is null.
        tmpRecord[0] = 0x00;
        Assert.Null(new SMS(tmpRecord).Text);
    }

    [Fact]
    public void MainFormWritesToTheCardAndAFreshOneReadsItBack()
    {
        TestHelper.UseSampleCard();
        // The V0 prefix means voice with 0 repeats, which the fresh form must read back.
        frmMain tmpForm = TestHelper.NewMainForm(new NotifyTarget("V0Boss", "0911222333"));
        string tmpMessage;
        Assert.True(tmpForm.mSIMCard.Connect(out tmpMessage));
        tmpForm.mSMSAlarmCallerCfg.mAlarmZones[2].AlarmSMSText = "Gate opened";
        tmpForm.mSMSAlarmCallerCfg.mAlarmZones[2].ResetSMSText = "大門已關上";
        Assert.True(tmpForm.WriteADNToSIM(out tmpMessage), tmpMessage);
        Assert.True(tmpForm.WriteSMSToSIM(out tmpMessage), tmpMessage);

        // A second form without targets reads everything back from the same card file.
        frmMain tmpFresh = TestHelper.NewMainForm();
        tmpFresh.Show();
        Assert.True(tmpFresh.mSIMCard.Connect(out tmpMessage));
        using (DialogDriver tmpDriver = new DialogDriver())
        {
            // ReadFromSIM is expected to finish without opening any message box.
            tmpFresh.ReadFromSIM();
            Assert.Empty(tmpDriver.Messages);
        }
        Assert.Equal("Gate opened", tmpFresh.mSMSAlarmCallerCfg.mAlarmZones[2].AlarmSMSText);
        Assert.Equal("大門已關上", tmpFresh.mSMSAlarmCallerCfg.mAlarmZones[2].ResetSMSText);
        Assert.Null(tmpFresh.mSMSAlarmCallerCfg.mAlarmZones[0].AlarmSMSText);
        NotifyTarget tmpTarget = tmpFresh.mSMSAlarmCallerCfg.mNotifyTargets.Single();
        Assert.Equal("Boss", tmpTarget.PhoneID);
        Assert.True(tmpTarget.mbByVoice);
        Assert.Equal(0, tmpTarget.mVoiceRepeatCount);
        Assert.Equal(2, TestHelper.Field<DataGridView>(tmpFresh, "dgvNotifyTarget").Rows.Count);
        tmpFresh.Close();
    }

    [Fact]
    public void WriteToSIMValidatesAsksAndReportsSuccess()
    {
        TestHelper.UseSampleCard();
        // A target with an empty number fails validation, and WriteToSIM reports that in exactly
        // one message box.
        frmMain tmpForm = TestHelper.NewMainForm(new NotifyTarget("Home", ""));
        string tmpMessage;
        Assert.True(tmpForm.mSIMCard.Connect(out tmpMessage));
        using (DialogDriver tmpDriver = new DialogDriver())
        {
            tmpForm.WriteToSIM();
            Assert.Contains(NotifyTargetResx.strNotifyTargetValidateErrorPhoneNumberCanNotBeEmpty, tmpDriver.Messages.Single());
        }

        tmpForm.mSMSAlarmCallerCfg.mNotifyTargets[0].PhoneNumber = "0911000222";
        using (DialogDriver tmpDriver = new DialogDriver())
        {
            tmpForm.WriteToSIM();
            // Once the number is valid, WriteToSIM first warns that the card will be overwritten,
            // which the driver answers OK, and then reports success.
            Assert.Equal(new[] { frmMainResx.strWriteToSIMWillOverwriteAllTheDataOnSIMCard, frmMainResx.strWriteToSIMOK }, tmpDriver.Messages);
        }
        Assert.Equal("Home", SIMUtil.ReadADNs(tmpForm.mSIMCard.ICard, out tmpMessage)[0].ID);
    }

    [Fact]
    public void ConnectWarnsWhenTheServiceCentreIsMissing()
    {
        string tmpPath = TestHelper.UseSampleCard();
        // After this edit to the card file, connecting still succeeds but warns once that the
        // service centre address is empty, and writing stays enabled.
        File.WriteAllText(tmpPath, File.ReadAllText(tmpPath).Replace("FF FF FF FF FF FF FF FF FF FF FF FF FD", "FF FF FF FF FF FF FF FF FF FF FF FF FF"));
        frmMain tmpForm = TestHelper.NewMainForm();
        using (DialogDriver tmpDriver = new DialogDriver())
        {
            Assert.True(tmpForm.ConnectToSIM());
            Assert.Equal(frmMainResx.strTSServiceCenterAddressIsEmpty, tmpDriver.Messages.Single());
        }
        Assert.True(TestHelper.Field<Button>(tmpForm, "btnWriteToSIM").Enabled);
    }

    [Fact]
    public void InformationWindowShowsTheCardsNumbers()
    {
        TestHelper.UseSampleCard();
        frmSIMCardInformation tmpWindow = new frmSIMCardInformation();
        // LoadFormObj reads the IMSI, the card's own number and the service centre from the
        // connected card into the text boxes.
        tmpWindow.LoadFormObj(TestHelper.ConnectedCard());
        Assert.Equal("466920123456789", TestHelper.Field<TextBox>(tmpWindow, "txtIMSI").Text);
        Assert.Equal("0912000111", TestHelper.Field<TextBox>(tmpWindow, "txtDialingNumber").Text);
        Assert.Equal("886935874443", TestHelper.Field<TextBox>(tmpWindow, "txtServiceCenter").Text);

        // An unused, all-FF record before the card's own number is skipped.
        string tmpPath = TestHelper.UseSampleCard();
        // The header is matched together with its newline, so the FF line lands as the first
        // record of that file.
        File.WriteAllText(tmpPath, File.ReadAllText(tmpPath).Replace("[7F10/6F40 records CHV1]\n", "[7F10/6F40 records CHV1]\n" + string.Join(" ", Enumerable.Repeat("FF", 28)) + "\n"));
        string tmpNumber, tmpMessage;
        Assert.True(SIMUtil.ReadDialingNumberInMSISDNFile(TestHelper.ConnectedCard().ICard, out tmpNumber, out tmpMessage), tmpMessage);
        Assert.Equal("0912000111", tmpNumber);
    }

    [Fact]
    public void APDUShellSendsHexAndRefusesTheRest()
    {
        TestHelper.UseSampleCard();
        frmMain tmpMain = TestHelper.NewMainForm();
        frmAPDUShell tmpShell = new frmAPDUShell();
        tmpShell.LoadFormObj();
        tmpShell.Show();
        TextBox tmpOutput = TestHelper.Field<TextBox>(tmpShell, "txtOutput");
        // Before the main form's card is connected, the shell answers with a not-connected text.
        tmpShell.SendAPDU("A0 A4 00 00 02 7F 10");
        Assert.Contains("尚未連線", tmpOutput.Text);

        string tmpMessage;
        Assert.True(tmpMain.mSIMCard.Connect(out tmpMessage));
        tmpShell.SendAPDU("A0 A4 00 00 02 7F 10");
        // Status 9F 1A says 26 bytes are waiting, which the next command, GET RESPONSE with length
        // 1A, fetches; hex is accepted with or without spaces.
        Assert.Contains("SW1 SW2 = 9F 1A", tmpOutput.Text);
        tmpShell.SendAPDU("A0C000001A");
        // The returned header has 7F 10 at bytes 4 and 5, the ID of the selected file.
        Assert.Contains("< 00 00 00 00 7F 10 02", tmpOutput.Text);
        // Text that is not hex is refused, and the last non-empty output line quotes it.
        tmpShell.SendAPDU("zz");
        Assert.Contains("zz", tmpOutput.Text.Split('\n').Last(l => l.Length > 1));
        tmpShell.Close();
    }
}
