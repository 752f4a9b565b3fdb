' Grants full control on a fixed web folder to two local accounts. Main calls SetPermissionsEx
' once per account; each call reads the folder's security descriptor, appends two allow entries to
' its discretionary ACL and writes the descriptor back.
Imports System.IO
Imports System.Security
Imports System.Security.Permissions
Imports System.Security.Principal

Namespace SetPermissions
	Module SetPermissions

		Public Sub Main()
			Dim vPhysicalPath As String
			System.Console.WriteLine("Please wait")
			System.Console.WriteLine("Attempting to configure permissions on c:\inetpub\wwwroot\expression...")
			vPhysicalPath = "c:\inetpub\wwwroot\expression"
			' Account names take the form MACHINE\ASPNET and MACHINE\IUSR_MACHINE, built from the
			' local machine name.
			SetPermissionsEx(vPhysicalPath, Environment.MachineName & "\ASPNET")
			SetPermissionsEx(vPhysicalPath, Environment.MachineName & "\IUSR_" & Environment.MachineName)
		End Sub

		Public Sub SetPermissionsEx(ByRef vPath As String, ByVal UserName As String)
			Dim ACE1 As ActiveDs.AccessControlEntry
			Dim ACE2 As ActiveDs.AccessControlEntry
			Dim ACL As ActiveDs.AccessControlList
			Dim SecurityDesc As ActiveDs.SecurityDescriptor

			Dim objSecurity As New ADSSECURITYLib.ADsSecurity()
			SecurityDesc = objSecurity.GetSecurityDescriptor("FILE://" & vPath)
			ACL = SecurityDesc.DiscretionaryAcl

			Dim objSID As New ADSSECURITYLib.ADsSID()
			objSID.SetAs(ADSSECURITYLib.ADS_SID_FORMAT.ADS_SID_SAM, UserName)

			objSID.GetAs(ADSSECURITYLib.ADS_SID_FORMAT.ADS_SID_SDDL)

			ACE1 = New ActiveDs.AccessControlEntry()
			ACE1.Trustee = UserName
			ACE1.AccessMask = ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_GENERIC_ALL
			ACE1.AceType = 0 ' Access Allowed
			' The flags add up as 1 + 2 + 8 = 11.
			ACE1.AceFlags = 11 ' Object Inherit, Container Inherit, Inherit Only

			ACL.AddAce(ACE1)

			ACE2 = New ActiveDs.AccessControlEntry()
			ACE2.Trustee = UserName
			ACE2.AccessMask = ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_GENERIC_ALL
			ACE2.AceType = 0 ' Access Allowed
			' Without the inherit-only bit, this entry also applies to the folder itself.
			ACE2.AceFlags = 3 ' Object Inherit, Container Inherit
			ACL.AddAce(ACE2)


			SecurityDesc.DiscretionaryAcl = ACL
			' Changes to the ACL reach the folder only once the descriptor is written back here.
			objSecurity.SetSecurityDescriptor(SecurityDesc)


		End Sub

	End Module
End Namespace
