/// <summary>
/// Pairs a phone ID with its dialing number as two public fields.
/// </summary>
public class IDAndDialingNumber {
    public string mID;
    public string mDialingNumber;

    public IDAndDialingNumber(string tmpID, string tmpDialingNumber) {
        mID = tmpID;
        mDialingNumber = tmpDialingNumber;
    }
}
