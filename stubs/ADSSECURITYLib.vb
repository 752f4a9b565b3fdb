' Stand-in for the ADsSecurity COM library (ADSSECURITYLib), which can't be had here: only the members that
' SetPermissions uses. It keeps each path's access list in memory for the life of the process, as Windows keeps
' a file's, and has no account database, so a SID is the account's name as it was given.
Namespace ADSSECURITYLib
	Public Enum ADS_SID_FORMAT
		ADS_SID_SAM
		ADS_SID_SDDL
	End Enum

	Public Class ADsSID
		Private Value As Object

		Public Sub SetAs(ByVal Format As ADS_SID_FORMAT, ByVal Value As Object)
			Me.Value = Value
		End Sub

		Public Function GetAs(ByVal Format As ADS_SID_FORMAT) As Object
			Return Value
		End Function
	End Class

	Public Class ADsSecurity
		Private Shared ReadOnly Kept As New Dictionary(Of String, ActiveDs.AccessControlList)
		Private Path As String

		Public Function GetSecurityDescriptor(ByVal Path As String) As ActiveDs.SecurityDescriptor
			Me.Path = Path
			Dim Descriptor As New ActiveDs.SecurityDescriptor()
			If Kept.ContainsKey(Path) Then Descriptor.DiscretionaryAcl = CopyOf(Kept(Path))
			Return Descriptor
		End Function

		Public Sub SetSecurityDescriptor(ByVal Descriptor As ActiveDs.SecurityDescriptor)
			Kept(Path) = CopyOf(Descriptor.DiscretionaryAcl)
			For Each Ace As ActiveDs.AccessControlEntry In Kept(Path)
				Console.WriteLine("{0}: {1} mask &H{2:X} type {3} flags {4}", Path, Ace.Trustee, Ace.AccessMask, Ace.AceType, Ace.AceFlags)
			Next
		End Sub

		Private Shared Function CopyOf(ByVal Acl As ActiveDs.AccessControlList) As ActiveDs.AccessControlList
			CopyOf = New ActiveDs.AccessControlList()
			For Each Ace As ActiveDs.AccessControlEntry In Acl
				CopyOf.AddAce(Ace)
			Next
		End Function
	End Class
End Namespace
