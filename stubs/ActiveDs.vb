' Stand-in for ADSI's ActiveDs COM library, which can't be had here: only the members that SetPermissions uses.
Namespace ActiveDs
	Public Enum ADS_RIGHTS_ENUM
		ADS_RIGHT_GENERIC_ALL = &H10000000
	End Enum

	Public Class AccessControlEntry
		Public Trustee As String
		Public AccessMask As Integer
		Public AceType As Integer
		Public AceFlags As Integer
	End Class

	Public Class AccessControlList
		Implements IEnumerable
		Private ReadOnly Entries As New List(Of AccessControlEntry)

		Public Sub AddAce(ByVal Ace As AccessControlEntry)
			Entries.Add(Ace)
		End Sub

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Entries.GetEnumerator()
		End Function
	End Class

	Public Class SecurityDescriptor
		Public DiscretionaryAcl As New AccessControlList()
	End Class
End Namespace
