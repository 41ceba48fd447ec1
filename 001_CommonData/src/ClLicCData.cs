/*
 * Declares the licMode, logMode and ReturnCode enumerations with explicit numeric values, plus
 * CkLicInfo, which pairs a licMode with a key string.
 */
namespace CommonData {
    public class ClLicCData {

        public ClLicCData() {

        }

        /// <summary>
        /// The values are not contiguous (isTrial is 9), so casting any other int still compiles
        /// but matches no named member.
        /// </summary>
        public enum licMode {
            isTrue = 1,    //ﾗｲｾｽｽｺﾄ｣ﾊｽ
            isFalse = 0,   //ﾗｲｾｽｽｺﾄ｣ﾊｽ
            isTrial = 9    //ﾗｲｾｽｽｺﾄ｣ﾊｽ
        }
        public enum logMode {
            Open = 0,      //･ｪﾊｼﾖｴﾐﾐ
            logForLicenceCheck = 5,       //ﾖﾈﾐ砉ﾜﾀ・
            logForEndThisApp = 9      //ﾀ｣ｻｻﾖｴﾐﾐ
            //ｲｻﾒｪﾊｹﾓﾃ1ｻ箚ｻﾊｹﾓﾃﾖｴﾐﾐﾋ・
        }
        public enum ReturnCode {
            NormalCode = 0,        //ﾁｺﾊｽﾖｴﾐﾐ   ﾗｲｾｽｺﾄﾃｻﾓﾐﾓｰﾏ
            IllegalCode = 91,      //ｷﾇｷ羞ﾈﾖｴﾐﾐ ﾗｲｾｽﾓｰﾏ
            NotApplicableCode = 92 //ﾎｴﾖｴﾐﾐ
        }

        public class CkLicInfo {
            public licMode lic;
            public string key;
            /// <summary>
            /// A new CkLicInfo starts with lic set to isFalse (0) and key set to an empty string
            /// rather than null.
            /// </summary>
            public CkLicInfo() {
                lic = licMode.isFalse;
                key = "";
            }
        }
    }
}
