' Contract for a log entry holding creator, creation date and IP, printable as text and as a short
' ID.
Namespace EnsinoBasico.Log
	Public Interface I

		Function PrettyPrint() As String
		Function FriendlyID() As String

		Property CreatedBy As String
		Property CreatedOn As Date
		Property IP As String

	End Interface
End Namespace
