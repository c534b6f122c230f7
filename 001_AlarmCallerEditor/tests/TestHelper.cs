using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using AlarmCallerEditor;
using Xunit;

// The card stand-in is chosen by an environment variable and the forms share one display, so
// the tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

static class TestHelper
{
    /// <summary>
    /// A fresh copy of the sample card, named by SIMCARD_FILE; optionally with CHV1 enabled.
    /// </summary>
    public static string UseSampleCard(bool tmpbPINEnabled = false)
    {
        string tmpPath = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".sim");
        string tmpText = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleSIM.txt"));
        if (tmpbPINEnabled) tmpText = tmpText.Replace("CHV1 1234 disabled 3", "CHV1 1234 enabled 3");
        File.WriteAllText(tmpPath, tmpText);
        Environment.SetEnvironmentVariable("SIMCARD_FILE", tmpPath);
        return tmpPath;
    }

    public static SIMCard ConnectedCard()
    {
        SIMCard tmpSIMCard = new SIMCard();
        string tmpMessage;
        Assert.True(tmpSIMCard.Connect(out tmpMessage), tmpMessage);
        return tmpSIMCard;
    }

    /// <summary>
    /// The main window as Program.Main makes and shows it, connected to a fresh sample card.
    /// </summary>
    public static frmMain ShownMainFormOnTheSampleCard()
    {
        UseSampleCard();
        Globals.gfrmMain = new frmMain();
        Globals.gfrmMain.LoadFormObj();
        Globals.gfrmMain.Show();
        string tmpMessage;
        Assert.True(Globals.gfrmMain.mSIMCard.Connect(out tmpMessage), tmpMessage);
        return Globals.gfrmMain;
    }

    public static object Call(object tmpTarget, string tmpMethod, params object[] tmpArgs)
    {
        return tmpTarget.GetType().GetMethod(tmpMethod, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).Invoke(tmpTarget, tmpArgs);
    }

    public static T Field<T>(object tmpTarget, string tmpName)
    {
        for (Type tmpType = tmpTarget.GetType(); tmpType != null; tmpType = tmpType.BaseType)
        {
            FieldInfo tmpField = tmpType.GetField(tmpName, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance);
            if (tmpField != null) return (T)tmpField.GetValue(tmpTarget);
        }
        throw new MissingFieldException(tmpName);
    }

    /// <summary>
    /// The main window as Program.Main makes it, with these targets filled in as ReadFromSIM
    /// does: unbound while the list grows, which Mono's grid does not survive.
    /// </summary>
    public static frmMain NewMainForm(params NotifyTarget[] tmpTargets)
    {
        Globals.gfrmMain = new frmMain();
        Globals.gfrmMain.LoadFormObj();
        BindingSource tmpBinding = Field<BindingSource>(Globals.gfrmMain, "bsNotifyTarget");
        tmpBinding.DataSource = null;
        foreach (NotifyTarget tmpTarget in tmpTargets) Globals.gfrmMain.mSMSAlarmCallerCfg.mNotifyTargets.Add(tmpTarget);
        tmpBinding.DataSource = Globals.gfrmMain.mSMSAlarmCallerCfg.mNotifyTargets;
        return Globals.gfrmMain;
    }
}

/// <summary>
/// Answers the modal dialogs the code under test opens: message boxes get mAnswer and their
/// texts are kept in Messages; other dialogs go to the handler.
/// </summary>
sealed class DialogDriver : IDisposable
{
    public readonly List<string> Messages = new List<string>();
    private readonly DialogResult mAnswer;
    private readonly Action<Form> mHandler;
    private readonly HashSet<Form> mSeen = new HashSet<Form>();
    private readonly Timer mTimer = new Timer { Interval = 50 };

    public DialogDriver(DialogResult tmpAnswer = DialogResult.OK, Action<Form> tmpHandler = null)
    {
        mAnswer = tmpAnswer;
        mHandler = tmpHandler;
        mTimer.Tick += Tick;
        mTimer.Start();
    }

    private void Tick(object sender, EventArgs e)
    {
        foreach (Form tmpForm in Application.OpenForms.Cast<Form>().ToList())
        {
            if (!tmpForm.Visible || !tmpForm.Modal || !mSeen.Add(tmpForm)) continue;
            FieldInfo tmpText = tmpForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
            if (tmpText != null)
            {
                Messages.Add((string)tmpText.GetValue(tmpForm));
                tmpForm.DialogResult = mAnswer;
            }
            else if (mHandler != null)
            {
                mHandler(tmpForm);
            }
        }
    }

    public void Dispose()
    {
        mTimer.Dispose();
    }
}
