// Stand-in for the PC/SC smart-card wrapper library that the program talks to, with only the
// members the program calls. There is no card reader here: CardNative hands every APDU to the
// SIM card stand-in (SIMCardFile) kept in the text file named by SIMCARD_FILE.
using System;
using System.IO;

public enum SHARE { Exclusive, Shared, Direct }

public enum PROTOCOL { T0, T1, T0orT1 }

/// <summary>
/// One command APDU. P3 is Lc when data is given, else Le.
/// </summary>
public class APDUCommand {
    public byte Class, Ins, P1, P2, P3;
    public byte[] Data;

    public APDUCommand(byte tmpClass, byte tmpIns, byte tmpP1, byte tmpP2, byte[] tmpData, byte tmpP3) {
        Class = tmpClass; Ins = tmpIns; P1 = tmpP1; P2 = tmpP2; Data = tmpData; P3 = tmpP3;
    }
}

/// <summary>
/// The card's answer: the data (empty when there is none) and the status words.
/// </summary>
public class APDUResponse {
    public byte[] Data;
    public byte SW1, SW2;

    public APDUResponse(byte[] tmpData, byte tmpSW1, byte tmpSW2) {
        Data = tmpData ?? new byte[0]; SW1 = tmpSW1; SW2 = tmpSW2;
    }
}

public interface ICard {
    string[] ListReaders();
    void Connect(string tmpReader, SHARE tmpShare, PROTOCOL tmpProtocol);
    APDUResponse Transmit(APDUCommand tmpCommand);
}

/// <summary>
/// SIMCARD_FILE unset: no reader. Set to a missing file: a reader with no card, so Connect
/// throws. Otherwise the file is the card in the one reader.
/// </summary>
public class CardNative : ICard {
    public const string ReaderName = "SIM card file reader";
    private SIMCardFile mCard;

    public string[] ListReaders() {
        return string.IsNullOrEmpty(Environment.GetEnvironmentVariable("SIMCARD_FILE")) ? new string[0] : new[] { ReaderName };
    }

    public void Connect(string tmpReader, SHARE tmpShare, PROTOCOL tmpProtocol) {
        string tmpPath = Environment.GetEnvironmentVariable("SIMCARD_FILE");
        if (tmpReader != ReaderName || string.IsNullOrEmpty(tmpPath)) throw new InvalidOperationException("Unknown reader: " + tmpReader);
        if (!File.Exists(tmpPath)) throw new InvalidOperationException("No card in reader " + tmpReader);
        mCard = new SIMCardFile(tmpPath);
    }

    public APDUResponse Transmit(APDUCommand tmpCommand) {
        if (mCard == null) throw new InvalidOperationException("No card connected");
        return mCard.Transmit(tmpCommand);
    }
}
