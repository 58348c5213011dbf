' Holds the data for one student to import: identity and sending-school details as text, a nested
' StudentToExport object, a process number, an enrollment year and two byte arrays. The
' constructor copies each argument into its matching property.
Namespace IOStudentInovar
Public Class DTOStudentToImport
    Public Property NumID As String
    Public Property Name As String
    Public Property SendingSchool As String
    Public Property SendingSchoolID As String
    ''' <summary>
    ''' The date is kept as plain text and is not parsed or checked here.
    ''' </summary>
    Public Property SendingDate As String
    Public Property StudentToImport As StudentToExport
    Public Property NumProcess As Integer
    Public Property RegBiograficoSecundario As Byte()
    Public Property RegBiograficoBasico As Byte()
    Public Property AnoParaMatricula As Integer
    ''' <summary>
    ''' No argument is validated, so Nothing values pass through as given. The byte arrays are
    ''' stored by reference, not copied.
    ''' </summary>
    Public Sub New(numID As String, name As String, sendingSchool As String, sendingSchoolID As String, sendingDate As String, studentToImport As StudentToExport, numProcess As Integer, RegBiograficoSecundario As Byte(), RegBiograficoBasico As Byte(), AnoParaMatricula As Integer)
        Me.AnoParaMatricula = AnoParaMatricula
        Me.NumID = numID
        Me.Name = name
        Me.SendingSchoolID = sendingSchoolID
        Me.SendingSchool = sendingSchool
        Me.SendingDate = sendingDate
        Me.StudentToImport = studentToImport
        Me.NumProcess = numProcess
        Me.RegBiograficoBasico = RegBiograficoBasico
        Me.RegBiograficoSecundario = RegBiograficoSecundario
    End Sub
End Class
End Namespace
