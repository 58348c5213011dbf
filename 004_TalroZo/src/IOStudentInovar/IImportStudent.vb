' Contract for importing transferred students: both Get calls take a school ID and a temporary
' URL, returning students pending or already imported, and SaveStudents stores a chosen list.
Namespace IOStudentInovar
	Public Interface IImportStudent

		Function GetStudentsToImport(schoolID As String, tempUrl As String) As List(Of DTOStudentToImport)
		Function GetStudentsAlreadyImported(schoolID As String, tempUrl As String) As List(Of DTOStudentToImport)
        Sub SaveStudents(lStudents As List(Of DTOStudentToImport), schoolID As String, user As String, ip As String)

    End Interface
End Namespace
