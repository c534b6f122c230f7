/*
 * Static defaults for the data folder, the XML file names and the maximum alarm zone count.
 */
namespace AlarmCallerEditor {
    class Environ {
        public static string envDataPath = "./";
        public static string envFileName = "CmdList.xml";
        public static string envApduFile = "ApduList.xml";
        public static string envSequenceFile = "SequenceList.xml";
        public static int envMaxAlarmZone = 8;
    }
}
