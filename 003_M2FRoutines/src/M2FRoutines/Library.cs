/*
 * Creates one license COM object from a fixed class id on first use and caches it in a static
 * field. Creation errors are not thrown; they give a null return and a message that LatestError
 * reads back.
 */
namespace M2FRoutines {
    using M2FExt;
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;
    using System;
    using System.Runtime.InteropServices;
    
    
    [StandardModule()]
    internal sealed class Library {
        
        private static string m_ErrorMsg = "";

        private static ExtLicense m_License = null;
        
        /// <summary>
        /// The error text is reset on every call, so it only describes the latest call. If creation
        /// throws, this returns null with e.g. "[oLicense] &lt;HResult&gt;: &lt;message&gt; (abcE)"
        /// and leaves the cache empty, so the next call tries again.
        /// </summary>
        internal static ExtLicense oLicense() {
            string TEMP = "a";
            try {
                m_ErrorMsg = "";
                TEMP = (TEMP + "b");
                if ((m_License == null)) {
                    TEMP = (TEMP + "c");
                    m_License = (ExtLicense)(Activator.CreateInstance(Marshal.GetTypeFromCLSID(new System.Guid("439D3AA5-D0E9-437C-BAD2-91EAA086371B"))));
                }
                TEMP = (TEMP + "d");
                return m_License;
            }
            catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                TEMP = (TEMP + "E");
                m_ErrorMsg = ((((("[oLicense] " + ex2.HResult.ToString()) 
                                + ": ") 
                                + ex2.Message) + " (") 
                                + (TEMP + ")"));
                ProjectData.ClearProjectError();
                return null;
            }
        }
        
        /// <summary>
        /// Empty after a successful oLicense call; otherwise holds its formatted failure text.
        /// </summary>
        internal static string LatestError() {
            return m_ErrorMsg;
        }
    }
}
