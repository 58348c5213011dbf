Namespace InovarProfij

    ''' <summary>
    ''' What a vocational course's diploma prints for one student, field by field (the positions are
    ''' DiplomaPrinterPositonsHelper's).
    ''' </summary>
    Public Class DiplomaPrinterInfoAluno

        ''' <summary>The date of conclusion as printed: day, month name and year.</summary>
        Public Class ConclusionDate
            ''' <summary>
            ''' Day, Month and Year are stored as separate strings exactly as passed, so nothing
            ''' here checks that together they make a valid date.
            ''' </summary>
            Public Property Day As String
            Public Property Month As String
            Public Property Year As String

            Public Sub New(day As String, month As String, year As String)
                Me.Day = day
                Me.Month = month
                Me.Year = year
            End Sub
        End Class

        ''' <summary>
        ''' Every property has a public setter, so any field can still be changed after the
        ''' constructor has filled it.
        ''' </summary>
        Public Property Name As String
        ''' <summary>
        ''' BirthDate and IdentificationDocumentDate are Date values, unlike the text fields around
        ''' them, so any formatting for printing happens outside this class.
        ''' </summary>
        Public Property BirthDate As Date
        Public Property Parish As String
        Public Property Town As String
        Public Property IdentificationDocumentNumber As String
        Public Property IdentificationDocumentLocal As String
        Public Property IdentificationDocumentDate As Date
        Public Property CourseType As String
        Public Property CourseLevel As String
        Public Property ApprovingAuthority As String
        Public Property CourseName As String
        ''' <summary>
        ''' The final average is carried twice, as a number written as text and as its words; both
        ''' are taken separately, so nothing keeps them in agreement.
        ''' </summary>
        Public Property FinalAverageNumeric As String
        Public Property FinalAverageText As String
        Public Property SchoolName As String
        ''' <summary>Nothing when the qualification has no date of conclusion.</summary>
        Public Property DateOfConclusion As ConclusionDate
        ''' <summary>
        ''' Sheet, CertificateNumber, AcademicYear and Serie are free text with no format imposed
        ''' here.
        ''' </summary>
        Public Property Sheet As String
        Public Property CertificateNumber As String
        Public Property AcademicYear As String
        Public Property Serie As String

        ''' <summary>
        ''' Each argument is copied unchanged into the property of the same name, with no validation
        ''' or defaults, so a Nothing dateOfConclusion stays Nothing.
        ''' </summary>
        Public Sub New(name As String, birthDate As Date, parish As String, town As String, identificationDocumentNumber As String,
                       identificationDocumentLocal As String, identificationDocumentDate As Date, courseType As String, courseLevel As String,
                       approvingAuthority As String, courseName As String, finalAverageNumeric As String, finalAverageText As String,
                       schoolName As String, dateOfConclusion As ConclusionDate, sheet As String, certificateNumber As String,
                       academicYear As String, serie As String)
            Me.Name = name
            Me.BirthDate = birthDate
            Me.Parish = parish
            Me.Town = town
            Me.IdentificationDocumentNumber = identificationDocumentNumber
            Me.IdentificationDocumentLocal = identificationDocumentLocal
            Me.IdentificationDocumentDate = identificationDocumentDate
            Me.CourseType = courseType
            Me.CourseLevel = courseLevel
            Me.ApprovingAuthority = approvingAuthority
            Me.CourseName = courseName
            Me.FinalAverageNumeric = finalAverageNumeric
            Me.FinalAverageText = finalAverageText
            Me.SchoolName = schoolName
            ' The ConclusionDate instance itself is assigned, so later changes made to that object
            ' through another reference show through here.
            Me.DateOfConclusion = dateOfConclusion
            Me.Sheet = sheet
            Me.CertificateNumber = certificateNumber
            Me.AcademicYear = academicYear
            Me.Serie = serie
        End Sub
    End Class

End Namespace
