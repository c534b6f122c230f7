/*
 * Checks the input rules of AlarmZone and NotifyTarget without any card. Each case builds an
 * object, calls Validate and inspects the returned message. The voice test shows that both a V
 * prefix on the name and the ByVoiceCode text set the voice flag and the repeat count.
 */
using System;
using AlarmCallerEditor;
using Xunit;

public class ValidationTests
{
    /// <summary>
    /// 161 plain characters pass the 160 limit, and 71 Chinese characters pass the 70 limit; a
    /// 5-character text is rejected too.
    /// </summary>
    [Theory]
    [InlineData(161, 'a')]
    [InlineData(5, 'a')]
    [InlineData(71, '警')]
    public void AlarmZoneRejectsTextsOutOfBounds(int tmpLength, char tmpChar)
    {
        AlarmZone tmpZone = new AlarmZone { Zone = 4, AlarmSMSText = new string(tmpChar, tmpLength) };
        string tmpMessage;
        Assert.False(tmpZone.Validate(out tmpMessage));
        // Each rejection message names zone 4.
        Assert.Contains("4", tmpMessage);

        // The alarm text is emptied so that only the reset text can cause the second failure.
        tmpZone.AlarmSMSText = "";
        tmpZone.ResetSMSText = new string(tmpChar, tmpLength);
        Assert.False(tmpZone.Validate(out tmpMessage));
        Assert.Contains("4", tmpMessage);
    }

    [Fact]
    public void VoiceCodeAndPhoneIDPrefix()
    {
        Assert.Equal(11, NotifyTarget.mByVoiceCodeTexts.Length);
        Assert.DoesNotContain(NotifyTarget.mByVoiceCodeTexts, t => t.Contains("\r"));
        // Entry 5 means voice with 4 repeats and reads back as the same text; entry 0 turns voice
        // off.
        NotifyTarget tmpTarget = new NotifyTarget { ByVoiceCode = NotifyTarget.mByVoiceCodeTexts[5] };
        Assert.True(tmpTarget.mbByVoice);
        Assert.Equal(4, tmpTarget.mVoiceRepeatCount);
        Assert.Equal(NotifyTarget.mByVoiceCodeTexts[5], tmpTarget.ByVoiceCode);
        tmpTarget.ByVoiceCode = NotifyTarget.mByVoiceCodeTexts[0];
        Assert.False(tmpTarget.mbByVoice);

        tmpTarget = new NotifyTarget("V3Home", "0912345678");
        Assert.True(tmpTarget.mbByVoice);
        Assert.Equal(3, tmpTarget.mVoiceRepeatCount);
        Assert.Equal("Home", tmpTarget.PhoneID);
    }

    [Fact]
    public void NotifyTargetRejectsBadNamesAndNumbers()
    {
        string tmpMessage;
        // Seventeen characters exceed the name limit, and 21 digits exceed the number limit.
        Assert.False(new NotifyTarget(new string('n', 17), "0912345678").Validate(true, out tmpMessage));
        Assert.False(new NotifyTarget("Home", "09123A5678").Validate(true, out tmpMessage));
        // The message for a bad number quotes the offending character itself, not only the whole
        // number.
        Assert.Contains("A", tmpMessage.Replace("09123A5678", ""));
        Assert.False(new NotifyTarget("Home", new string('1', 21)).Validate(true, out tmpMessage));
        // The flag decides the empty number: allowed when true, refused with its own message when
        // false.
        Assert.True(new NotifyTarget("Home", "").Validate(true, out tmpMessage));
        Assert.False(new NotifyTarget("Home", "").Validate(false, out tmpMessage));
        Assert.Equal(NotifyTargetResx.strNotifyTargetValidateErrorPhoneNumberCanNotBeEmpty, tmpMessage);
        Assert.True(new NotifyTarget("家", "0912#345").Validate(false, out tmpMessage));
    }
}
