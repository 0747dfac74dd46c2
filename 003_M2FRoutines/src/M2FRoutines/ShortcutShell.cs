/*
 * Creates Windows .lnk shortcuts through the Shell automation objects and reads a shortcut's
 * target back. MakeShortcut cleans up its inputs and writes an empty file at the link's location.
 * It then finds that file as a shell folder item, gets its link object, and sets target,
 * description and working directory before saving. The values it computes are kept in fields
 * exposed by read-only properties. Flow records a trail of letters naming the steps that ran.
 * Failures are reported through ErrorMsg together with a false or "" return, not thrown.
 */
namespace M2FRoutines {
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;
    using Shell32;
    using System;
    using System.IO;
    using System.Runtime.InteropServices;
    
    
    public class ShortcutShell {
        
        private string m_ErrorMsg;
        
        private string m_ShortcutPath;
        
        private string m_ShortcutName;
        
        private string m_ShortcutTargetdir;
        
        private bool m_IsFolder;

        private string m_Description;

        private string m_ShortcutTarget;

        private string m_ShortcutStartIn;

        /// <summary>
        /// Letter trail of the last MakeShortcut call, e.g. "a0b56cdefghjklm" for a named,
        /// non-folder shortcut that succeeds.
        /// </summary>
        private string m_Flow;
        
        public ShortcutShell() : 
                base() {
            m_ErrorMsg = "";
            m_ShortcutPath = "";
            m_ShortcutName = "";
            m_ShortcutTargetdir = "";
            m_IsFolder = false;
            // The same default is restored by the Description setter when it is given null or "".
            m_Description = "Created by MailToFile (C)";
            m_ShortcutTarget = "";
            m_ShortcutStartIn = "";
            m_Flow = "";
        }
        
        /// <summary>
        /// Example: path "C:\Links", name "" and target dir "C:\Docs\a.txt". The part after the
        /// last backslash holds a dot, so the dir becomes "C:\Docs" and the name becomes "Docs".
        /// The file "C:\Links\Docs.lnk" is then written, and its link points at "C:\Docs" with an
        /// empty working directory.
        /// </summary>
        public bool MakeShortcut(string ShortcutPath, string ShortcutName, string ShortcutTargetDir, bool IsFolder = false) {
            string TEMP = "a";
            try {
                Shell shell;
                Folder Folder;
                FolderItem FolderItem;
                ShellLinkObject ShortcutLink;
                m_ErrorMsg = "";
                m_ShortcutPath = ShortcutPath;
                m_ShortcutName = ShortcutName;
                m_ShortcutTargetdir = ShortcutTargetDir;
                m_IsFolder = IsFolder;
                if (string.IsNullOrEmpty(m_ShortcutPath)) {
                    m_ErrorMsg = "Missing ShortcutPath";
                    return false;
                }
                if (string.IsNullOrEmpty(m_ShortcutTargetdir)) {
                    m_ErrorMsg = "Missing ShortcutTargetDir";
                    return false;
                }
                // Only the shortcut folder has forward slashes replaced; the target dir is used as
                // given.
                if (m_ShortcutPath.Contains("/")) {
                    m_ShortcutPath = m_ShortcutPath.Replace("/", "\\");
                }
                TEMP = (TEMP + "0");
                // The dot must come after the last backslash, so a folder such as "C:\v1.2\x" is
                // kept whole rather than cut.
                if ((Path.HasExtension(m_ShortcutTargetdir) 
                            && (m_ShortcutTargetdir.LastIndexOf(".") > m_ShortcutTargetdir.LastIndexOf("\\")))) {
                    m_ShortcutTargetdir = m_ShortcutTargetdir.Substring(0, m_ShortcutTargetdir.LastIndexOf("\\"));
                }
                // Removes one trailing backslash, so the name derived below is not empty.
                if (m_ShortcutTargetdir.EndsWith("\\")) {
                    TEMP = (TEMP + "3");
                    m_ShortcutTargetdir = m_ShortcutTargetdir.Substring(0, (m_ShortcutTargetdir.Length - 1));
                }
                TEMP = (TEMP + "b");
                if (string.IsNullOrEmpty(m_ShortcutName)) {
                    TEMP = (TEMP + "4");
                    // If the dir has no backslash, LastIndexOf gives -1 and the whole dir becomes
                    // the name.
                    m_ShortcutName = m_ShortcutTargetdir.Substring((m_ShortcutTargetdir.LastIndexOf("\\") + 1));
                }
                string ShortcutFile = Path.Combine(m_ShortcutPath, m_ShortcutName);
                if (!(ShortcutFile.EndsWith(".lnk"))) {
                    TEMP = (TEMP + "5");
                    ShortcutFile = (ShortcutFile + ".lnk");
                }
                if ((m_ShortcutName.EndsWith(".lnk") == false)) {
                    TEMP = (TEMP + "6");
                    m_ShortcutName = (m_ShortcutName + ".lnk");
                }
                TEMP = (TEMP + "c");
                // Creates or overwrites a zero-byte file. Items().Item below finds the shortcut by
                // file name, so the file has to exist first.
                File.WriteAllBytes(ShortcutFile, new byte[0]);
                TEMP = (TEMP + "d");
                shell = new Shell();
                Folder = shell.NameSpace(m_ShortcutPath);
                TEMP = (TEMP + "e");
                FolderItem = Folder.Items().Item(m_ShortcutName);
                TEMP = (TEMP + "f");
                ShortcutLink = ((ShellLinkObject)(FolderItem.GetLink));
                TEMP = (TEMP + "g");
                // This tests the caller's ShortcutName argument, not the derived one. With no
                // name, or with IsFolder, the link targets the dir itself. Otherwise it targets
                // dir\name: name "a.txt" gives file "a.txt.lnk" and target "C:\Docs\a.txt". In
                // this branch m_ShortcutName ends as "", which the ShortcutName property then
                // returns.
                if ((string.IsNullOrEmpty(ShortcutName) 
                            || (IsFolder == true))) {
                    TEMP = (TEMP + "7");
                    m_ShortcutName = "";
                }
                m_ShortcutTarget = Path.Combine(m_ShortcutTargetdir, m_ShortcutName);
                if (m_ShortcutTarget.EndsWith(".lnk")) {
                    TEMP = (TEMP + "8");
                    m_ShortcutTarget = m_ShortcutTarget.Substring(0, (m_ShortcutTarget.Length - ".lnk".Length));
                }
                ShortcutLink.Path = m_ShortcutTarget;
                TEMP = (TEMP + "h");
                ShortcutLink.Description = m_Description;
                ShortcutLink.Arguments = "";
                // The working directory is the target dir whenever a name was given, including the
                // IsFolder case.
                if (string.IsNullOrEmpty(ShortcutName)) {
                    TEMP = (TEMP + "i");
                    ShortcutLink.WorkingDirectory = "";
                }
                else {
                    TEMP = (TEMP + "j");
                    ShortcutLink.WorkingDirectory = m_ShortcutTargetdir;
                }
                TEMP = (TEMP + "k");
                // Read back from the link object, so the property reports the value the shell
                // accepted.
                m_ShortcutStartIn = ShortcutLink.WorkingDirectory;
                TEMP = (TEMP + "l");
                ShortcutLink.Save(ShortcutFile);
                TEMP = (TEMP + "m");
                return true;
            }
            catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                // The trail in brackets shows the last step reached. For example, "(a0b56c)" means
                // the empty file could not be written.
                m_ErrorMsg = (ex2.Message + (" (" + (TEMP + ")")));
                ProjectData.ClearProjectError();
                return false;
            }
            finally {
                // Runs on the early validation returns too, where Flow stays "a".
                m_Flow = TEMP;
            }
        }
        
        /// <summary>
        /// Expects a full path to an existing file whose name ends in ".lnk" in any letter case,
        /// and returns the path stored in the link. A name with no backslash makes Substring throw,
        /// so it ends in the catch with "". The error text is not cleared on success.
        /// </summary>
        public string ResolveShortcutFolder(string ShortcutName) {
            try {
                if (string.IsNullOrEmpty(ShortcutName)) {
                    m_ErrorMsg = "Missing Shortcut Name";
                    return "";
                }
                if ((ShortcutName.ToLower().EndsWith(".lnk") == false)) {
                    m_ErrorMsg = (("File is not a shortcut: \'" + ShortcutName) + "\'");
                    return "";
                }
                if ((File.Exists(ShortcutName) == false)) {
                    m_ErrorMsg = (("File Not found: \'" + ShortcutName) + "\'");
                    return "";
                }
                string ShortcutFolder = ShortcutName.Substring(0, ShortcutName.LastIndexOf("\\"));
                string FileName = ShortcutName.Substring((ShortcutName.LastIndexOf("\\") + 1));
                Shell shell = new Shell();
                Folder Folder = shell.NameSpace(ShortcutFolder);
                FolderItem FolderItem = Folder.Items().Item(FileName);
                ShellLinkObject ShortcutLink = ((ShellLinkObject)(FolderItem.GetLink));
                return ShortcutLink.Path;
            }
            catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                m_ErrorMsg = ex2.Message;
                ProjectData.ClearProjectError();
                return "";
            }
        }
        
        public string ShortcutPath {
            get {
                return m_ShortcutPath;
            }
        }
        
        public string ShortcutName {
            get {
                return m_ShortcutName;
            }
        }
        
        public string ShortcutTargetDir {
            get {
                return m_ShortcutTargetdir;
            }
        }
        
        public bool IsFolder {
            get {
                return m_IsFolder;
            }
        }
        
        /// <summary>
        /// Write-only. It only affects shortcuts made after it is set.
        /// </summary>
        public string Description {
            set {
                m_Description = value;
                if (string.IsNullOrEmpty(m_Description)) {
                    m_Description = "Created by MailToFile (C)";
                }
            }
        }
        
        public string ErrorMsg {
            get {
                return m_ErrorMsg;
            }
        }
        
        /// <summary>
        /// The target given to the last shortcut, with any ".lnk" already removed.
        /// </summary>
        public string ShortcutTarget {
            get {
                return m_ShortcutTarget;
            }
        }
        
        /// <summary>
        /// Working directory of the last shortcut as reported by the link object.
        /// </summary>
        public string ShortcutStartIn {
            get {
                return m_ShortcutStartIn;
            }
        }
        
        public string Flow {
            get {
                return m_Flow;
            }
        }
    }
}
