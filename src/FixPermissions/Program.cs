/*
 * Grants the built-in Users group full control over the current directory and everything beneath
 * it, but only when gta_sa.exe is there; otherwise it shows a message and exits.
 */
using System;
using System.IO;
using System.Security.AccessControl;
using System.Windows.Forms;
using System.Security.Principal;

namespace FixPermissions
{
    class Program
    {
        static void Main(string[] args)
        {
            if (!File.Exists(Environment.CurrentDirectory + "\\gta_sa.exe"))
            {
                MessageBox.Show("GTA: San Andreas does not exist!");
                return;
            }
            FileSystemRights NewRights = FileSystemRights.FullControl;
            // With no inheritance flags, this rule covers only the directory itself.
            FileSystemAccessRule NewAccessRule = new FileSystemAccessRule(new SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, null), NewRights, AccessControlType.Allow);
            DirectoryInfo di = new DirectoryInfo(Environment.CurrentDirectory);
            DirectorySecurity ds = di.GetAccessControl(AccessControlSections.Access);
            ds.AddAccessRule(NewAccessRule);
            InheritanceFlags iflags = InheritanceFlags.ContainerInherit | InheritanceFlags.ObjectInherit;
            // InheritOnly with both inherit flags makes this rule reach subfolders and files but
            // not the directory, so the two rules together cover the whole tree.
            NewAccessRule = new FileSystemAccessRule(new SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, new SecurityIdentifier("S-1-0-0")),
                NewRights, iflags, PropagationFlags.InheritOnly, AccessControlType.Allow);
            ds.AddAccessRule(NewAccessRule);
            // Nothing changes on disk until the edited access section is written back here.
            di.SetAccessControl(ds);
        }
    }
}
