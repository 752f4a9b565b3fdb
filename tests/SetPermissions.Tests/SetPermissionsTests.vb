''' <summary>
''' Runs SetPermissions.Main, then reads back the folder's kept access list and checks each entry
''' and their exact order.
''' </summary>
Public Class SetPermissionsTests
	<Fact>
	Public Sub MainGrantsBothAccountsOnTheFolderAndWhatIsInside()
		SetPermissions.SetPermissions.Main()
		Dim Machine As String = Environment.MachineName
		Dim Granted As New List(Of String)
		' A fresh ADsSecurity still sees Main's entries, because the stub keeps lists in a shared
		' dictionary keyed by path.
		For Each Ace As ActiveDs.AccessControlEntry In New ADSSECURITYLib.ADsSecurity().GetSecurityDescriptor("FILE://c:\inetpub\wwwroot\expression").DiscretionaryAcl
			Assert.Equal(&H10000000, Ace.AccessMask)
			Assert.Equal(0, Ace.AceType)
			Granted.Add(Ace.Trustee & " " & Ace.AceFlags)
		Next
		Assert.Equal({Machine & "\ASPNET 11", Machine & "\ASPNET 3", Machine & "\IUSR_" & Machine & " 11", Machine & "\IUSR_" & Machine & " 3"}, Granted)
	End Sub
End Class
