/*
 * Wraps the shared license object from Library in instance methods that never throw. Each method
 * catches any exception, stores "<HResult>: <message>" in this instance's error text and returns a
 * fallback value (-1, "", false or the current time). Callers should check ErrorMsg to tell a real
 * result from a fallback. Init reports whether the object can be created at all. The indexer
 * combines the license code with the expiry data into one readable line. Every member fetches the
 * object again through Library.oLicense, so if creation fails, the call on null throws and lands
 * in that member's catch.
 */
namespace M2FRoutines {
    using M2FExt;
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;
    using System;
    
    
    public class M2FLicense {
        
        /// <summary>
        /// Shared by every member. Most of them clear it first, so it reflects only the most recent
        /// call.
        /// </summary>
        private string m_ErrorMsg;
        
        private const int Verify_Bit_1 = 4096;
        
        private const int Verify_Bit_2 = 128;
        
        private const int Verify_Bit_3 = 131072;
        
        private const int Verify_Bit_4 = 8;
        
        private const int Verify_Bit_5 = 4;
        
        private const int Verify_Bit_6 = 2;
        
        private const int Non_Bit_5 = 0;
        
        private const int Non_Bit_6 = 1;
        
        /// <summary>
        /// Each Verify_Bit constant equals an enum value below. 135310 is their sum: 4096 + 128 +
        /// 131072 + 8 + 4 + 2. Non_Bit_5 and Non_Bit_6 match the two values that are not single set
        /// bits, 0 and 1.
        /// </summary>
        private const int Verify_Bit_Sum = 135310;
        
        /// <summary>
        /// Numeric codes as returned by GetMailToFileLicense. Six are distinct single bits, Vriend
        /// is 0 and Relatie is 1, so a returned code must be compared for equality, not tested by
        /// bit.
        /// </summary>
        public enum TMailToFileLicense {
            
            TMailToFileDemo = 4096,
            
            TMailToFileEasyWare = 128,
            
            TMailToFileFull = 131072,
            
            TMailToFileDocMan = 8,
            
            TMailToFileVriend = 0,
            
            TMailToFileRelatie = 1,
            
            TMailToFileEasy = 4,
            
            TMailToFileSaveAs = 2,
        }
        
        public M2FLicense() : 
                base() {
            m_ErrorMsg = "";
        }
        
        private void ClearErr() {
            m_ErrorMsg = "";
        }
        
        public string ErrorMsg() {
            return m_ErrorMsg;
        }
        
        /// <summary>
        /// Returns true when Library could create or reuse the license object; on false it copies
        /// Library's message. If the check itself throws, the catch appends "; [Init]
        /// &lt;HResult&gt;: &lt;message&gt; (aeF)" to whatever text was already stored.
        /// </summary>
        public bool Init() {
            string TEMP = "a";
            try {
                TEMP = (TEMP + "e");
                bool InitOpt = (Library.oLicense() != null);
                if ((InitOpt == false)) {
                    m_ErrorMsg = Library.LatestError();
                }
                return InitOpt;
            }
            catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                TEMP = (TEMP + "F");
                m_ErrorMsg = ((((m_ErrorMsg + "; [Init] ") 
                                + ex2.HResult.ToString()) 
                                + ": ") 
                                + ex2.Message) + " (";
                m_ErrorMsg = (m_ErrorMsg + (TEMP + ")"));
                ProjectData.ClearProjectError();
                return false;
            }
        }
        
        /// <summary>
        /// IName is passed by ref to the COM call, but it is this method's own copy, so a changed
        /// value never reaches the caller. Returns -1 on failure, and -1 matches no enum value.
        /// </summary>
        public int IGetMailToFileLicense(string IName, string RCode) {
            try {
                this.ClearErr();
                return Library.oLicense().GetMailToFileLicense(ref IName, RCode);
            }
            catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                m_ErrorMsg = (ex2.HResult.ToString() + (": " + ex2.Message));
                ProjectData.ClearProjectError();
                return -1;
            }
        }
        
        /// <summary>
        /// Returns the string produced by the COM object, or "" on failure.
        /// </summary>
        public string SetMailToFileLicense(string IName, string ICode) {
            try {
                this.ClearErr();
                return Library.oLicense().SetMailToFileLicense(ref IName, ref ICode);
            }
            catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                m_ErrorMsg = (ex2.HResult.ToString() + (": " + ex2.Message));
                ProjectData.ClearProjectError();
                return "";
            }
        }
        
        /// <summary>
        /// -1 on failure, which is outside any real year.
        /// </summary>
        public short ExpiryYear() {
            try {
                this.ClearErr();
                return Library.oLicense().ExpiryYear;
            }
            catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                m_ErrorMsg = (ex2.HResult.ToString() + (": " + ex2.Message));
                ProjectData.ClearProjectError();
                return -1;
            }
        }
        
        /// <summary>
        /// On failure returns the current time, which looks like a valid date; only ErrorMsg shows
        /// that it failed.
        /// </summary>
        public System.DateTime ExpiryDate() {
            try {
                this.ClearErr();
                return Library.oLicense().ExpiryDate;
            }
            catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                m_ErrorMsg = (ex2.HResult.ToString() + (": " + ex2.Message));
                ProjectData.ClearProjectError();
                return DateAndTime.Now;
            }
        }
        
        /// <summary>
        /// false on failure as well as for a license that has not expired, so check ErrorMsg.
        /// </summary>
        public bool HasExpired() {
            try {
                this.ClearErr();
                return Library.oLicense().HasExpired;
            }
            catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                m_ErrorMsg = (ex2.HResult.ToString() + (": " + ex2.Message));
                ProjectData.ClearProjectError();
                return false;
            }
        }
        
        public bool HasEndDate() {
            try {
                this.ClearErr();
                return Library.oLicense().HasEndDate;
            }
            catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                m_ErrorMsg = (ex2.HResult.ToString() + (": " + ex2.Message));
                ProjectData.ClearProjectError();
                return false;
            }
        }
        
        public bool IsSharepoint() {
            try {
                this.ClearErr();
                return Library.oLicense().IsSharepoint;
            }
            catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                m_ErrorMsg = (ex2.HResult.ToString() + (": " + ex2.Message));
                ProjectData.ClearProjectError();
                return false;
            }
        }
        
        /// <summary>
        /// Unlike the other members, this does not clear the error text first. A message from an
        /// earlier call can therefore remain after this succeeds.
        /// </summary>
        public string get_License2Text(int iMailToFileLicense) {
            try {
                return Library.oLicense().License2Text(ref iMailToFileLicense);
            }
            catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                m_ErrorMsg = (ex2.HResult.ToString() + (": " + ex2.Message));
                ProjectData.ClearProjectError();
                return "";
            }
        }
        
        /// <summary>
        /// The indexer is exposed under the name MailToFileLicenseToString. It turns a name and
        /// code into text such as "MailToFile Full (&lt;UntilString&gt; &lt;ExpiryDate&gt;)".
        /// UntilString and SinceString are the caller's words placed before the date.
        /// </summary>
        [System.Runtime.CompilerServices.IndexerNameAttribute("MailToFileLicenseToString")]
        public string this[string IName, string RCode, string UntilString, string SinceString] {
            get {
                this.ClearErr();
                try {
                    // Only Full, Easy, SaveAs and Demo get their own label. EasyWare, DocMan,
                    // Vriend, Relatie and the -1 failure code all fall to "MailToFile Demo
                    // [error]".
                    TMailToFileLicense iMailToFile = ((TMailToFileLicense)(this.IGetMailToFileLicense(IName, RCode)));
                    string TEMP = "";
                    switch (iMailToFile) {
                        case TMailToFileLicense.TMailToFileFull:
                            TEMP = "MailToFile Full";
                            break;
                        case TMailToFileLicense.TMailToFileEasy:
                            TEMP = "MailToFile Easy";
                            break;
                        case TMailToFileLicense.TMailToFileSaveAs:
                            TEMP = "MailToFile SaveAs";
                            break;
                        case TMailToFileLicense.TMailToFileDemo:
                            TEMP = "MailToFile Demo";
                            break;
                        default:
                            TEMP = "MailToFile Demo [error]";
                            break;
                    }
                    // A future expiry date adds the UntilString suffix. A past date adds the
                    // SinceString suffix only when HasExpired is also true; otherwise no suffix is
                    // added. Each property read here calls Library.oLicense again.
                    if (Library.oLicense().HasEndDate) {
                        if ((System.DateTime.Compare(Library.oLicense().ExpiryDate, DateAndTime.Now) > 0)) {
                            TEMP = (TEMP + (" (" + (UntilString + (" " + (Library.oLicense().ExpiryDate.ToString() + ")")))));
                        }
                        else {
                            if ((Library.oLicense().HasExpired == true)) {
                                TEMP = (TEMP + (" (" + (SinceString + (" " + (Library.oLicense().ExpiryDate.ToString() + ")")))));
                            }
                        }
                    }
                    return TEMP;
                }
                catch (Exception ex) {
                    ProjectData.SetProjectError(ex);
                    Exception ex2 = ex;
                    m_ErrorMsg = (ex2.HResult.ToString() + (": " + ex2.Message));
                    ProjectData.ClearProjectError();
                    // "[Error]" is returned in place of the text, with the details in ErrorMsg.
                    return "[Error]";
                }
            }
        }
    }
}
