/*
 * Decides whether this machine is registered by matching the first disk serial number reported
 * through WMI against embedded registration strings. Serials supplies the serial; CheckOffline
 * looks it up and caches a positive answer in a static flag so later calls skip the WMI query.
 * OfflineUser pairs an information string with an expiry date, and EntitlementResult is a plain
 * holder for a user, app, validity flag and message.
 */
#region Namespaces
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;
using lorlaVik.AutoCad;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.ApplicationServices;
using System.Management;

#endregion
namespace PrireTia
{
    internal class Lics
    {
        private static List<OfflineUser> PCIDCheck = new List<OfflineUser>()
        {
             new OfflineUser("SJilOFeTh-xT5gGC8NyGqbmbu-lt9bLL-s133ZC2M6c#PNY39200257210203726#Tran Van An#2022/03/04",new DateTime(2053,4,4))
        };
        /// <summary>
        /// Walks Win32_PhysicalMedia and keeps the first SerialNumber that is present and not empty
        /// once spaces are removed; a null serial is skipped and " AB 12 " becomes "AB12", after
        /// which the next item ends the loop. Returns an empty string when no disk gives one.
        /// </summary>
        public static string Serials()
        {
            var searcher = new ManagementObjectSearcher("SELECT * FROM Win32_PhysicalMedia");
            var s1 = "";
            foreach (ManagementBaseObject wmi_HD in searcher.Get())
            {
                if (wmi_HD["SerialNumber"] == null) continue;

                if (s1 == "") s1 = wmi_HD["SerialNumber"].ToString().Replace(" ", "");
                else break;
            }
            return s1;
        }

        static string _appID = "";

        static string RegisterUser =  "##0000_0000_0000_0001_00A0_7520_2733_3914.#BTLY628103N91P0G#0900000001#Dung#120k#20210807######Z4Y8D4SS#S21VNXAG606574A#binh.pham@mail.example#Pham Duc BinhWCC6Y0AKSUK7#P1701485000000001364#binh.pham@mail.example#Pham Duc Binh39N7R0SAS#S3YBNB0M324635V#binh.pham@mail.example#-01-11-2019-TF0500WJ37PJSV#184329457614#Vo Minh Khoa#https://profile.example/khoa############S3PV0DGW#Dell_1438WD-WMC6Y0L5ZE2A#HP An6479_A741_A020_008A.#HP An##";

        
        static string RegisterUser2021 = "##########uGzm_f-O1z0S5fNuSHRicByJTATanBk3iA90nSv_tbg#Binh#800k#20210721jV5TnBoe98FyxaDBZm0Mqib8J5AdKDniUZam2iJvODg#Binh#800k#202107216PVvHO2OfpR79ZONghtsZE5xS54HC2TIOjLhl4tQxpA#Binh#Free#20210721##";
        
        static bool mCheckOffline = false;

        static bool mCheckOnline = false;
        
        public static bool CheckOffline()
        {
            if (mCheckOffline) return true;

            var SerialNo = Serials();
            // Short or empty serials fail without being cached, so the next call queries WMI
            // again.
            if (SerialNo.Length < 5) return false;

            // Contains is a substring test, so a serial that appears anywhere inside the text is
            // accepted.
            mCheckOffline = RegisterUser.Contains(SerialNo);

            if (!mCheckOffline)
            {
                var n = DateTime.Now;
                // The second list is accepted only while the current year is before 2022.
                mCheckOffline = RegisterUser2021.Contains(SerialNo) && n.Year<2022;
            }

            return mCheckOffline;
        }

        static string EncryptPass = "@Encrypt";

        static zenvaLin secure = new zenvaLin();

        static bool mID = false;
        public static bool CheckPCID()
        {
            if (mID) return mID;

            return mID;
        }

        public class OfflineUser
        {
            public DateTime Expired;

            public string Information = "";
            public OfflineUser(string str, DateTime date)
            {
                Information = str;
                Expired = date;
            }
        }
    }

    public class EntitlementResult
    {
        public string UserId { get; set; }
        public string AppId { get; set; }
        public bool IsValid { get; set; }
        public string Message { get; set; }
    }
}
