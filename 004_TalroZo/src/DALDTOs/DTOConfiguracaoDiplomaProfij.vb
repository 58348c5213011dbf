' Holds one configuration record made of an integer key and 22 FieldPositon values, one for each
' named item such as name, birth date, course and conclusion date. The constructor receives all 23
' values and writes them straight into private backing fields. The public properties are plain
' get/set pass-throughs to those fields, so reading a property returns exactly what the
' constructor or the last setter stored. Nothing is validated, defaulted or derived, and no member
' reads another.
Namespace DALDTOs

    Public Class DTOConfiguracaoDiplomaProfij


        ''' <summary>
        ''' This is the only integer member. The constructor's id argument is stored here, while
        ''' every other property holds a FieldPositon.
        ''' </summary>
        Public Property PKConfiguracaoImpressaoDiploma As Integer
            Get
                Return _pkConfiguracaoImpressaoDiploma
            End Get
            Set(ByVal value As Integer)
                _pkConfiguracaoImpressaoDiploma = value
            End Set
        End Property

        ''' <summary>
        ''' Properties are declared in the reverse of the constructor's parameter order, from serie
        ''' back to name, so reading this list top-down does not match the order in which arguments
        ''' must be passed.
        ''' </summary>
        Public Property SeriePosition As FieldPositon
            Get
                Return _seriePosition
            End Get
            Set(ByVal value As FieldPositon)
                _seriePosition = value
            End Set
        End Property

        ''' <summary>
        ''' Like every accessor in this class, the setter stores the value as given with no check,
        ''' and the getter returns the field unchanged.
        ''' </summary>
        Public Property AcademicYearPosition As FieldPositon
            Get
                Return _academicYearPosition
            End Get
            Set(ByVal value As FieldPositon)
                _academicYearPosition = value
            End Set
        End Property

        Public Property CertificateNumberPosition As FieldPositon
            Get
                Return _certificateNumberPosition
            End Get
            Set(ByVal value As FieldPositon)
                _certificateNumberPosition = value
            End Set
        End Property

        Public Property SheetPosition As FieldPositon
            Get
                Return _sheetPosition
            End Get
            Set(ByVal value As FieldPositon)
                _sheetPosition = value
            End Set
        End Property

        ''' <summary>
        ''' The conclusion date is split into three independent positions for year, month and day.
        ''' The constructor takes them in day, month, year order, the opposite of how the properties
        ''' appear here.
        ''' </summary>
        Public Property DateOfConclusionPositionYear As FieldPositon
            Get
                Return _dateOfConclusionPositionYear
            End Get
            Set(ByVal value As FieldPositon)
                _dateOfConclusionPositionYear = value
            End Set
        End Property

        Public Property DateOfConclusionPositionMounth As FieldPositon
            Get
                Return _dateOfConclusionPositionMounth
            End Get
            Set(ByVal value As FieldPositon)
                _dateOfConclusionPositionMounth = value
            End Set
        End Property

        Public Property DateOfConclusionPositionDay As FieldPositon
            Get
                Return _dateOfConclusionPositionDay
            End Get
            Set(ByVal value As FieldPositon)
                _dateOfConclusionPositionDay = value
            End Set
        End Property

        Public Property SchoolNamePosition As FieldPositon
            Get
                Return _schoolNamePosition
            End Get
            Set(ByVal value As FieldPositon)
                _schoolNamePosition = value
            End Set
        End Property

        ''' <summary>
        ''' The final average has two separate positions, one for its text form and one for its
        ''' numeric form. The class keeps them independent and never computes one from the other.
        ''' </summary>
        Public Property FinalAverageTextPosition As FieldPositon
            Get
                Return _finalAverageTextPosition
            End Get
            Set(ByVal value As FieldPositon)
                _finalAverageTextPosition = value
            End Set
        End Property

        Public Property FinalAverageNumericPosition As FieldPositon
            Get
                Return _finalAverageNumericPosition
            End Get
            Set(ByVal value As FieldPositon)
                _finalAverageNumericPosition = value
            End Set
        End Property

        ''' <summary>
        ''' The approving authority is split into PartOne and PartTow. PartTow is declared first
        ''' here, but the constructor takes PartOne before PartTow, so positional arguments must
        ''' follow the constructor, not this listing.
        ''' </summary>
        Public Property ApprovingAuthorityPositionPartTow As FieldPositon
            Get
                Return _approvingAuthorityPositionPartTow
            End Get
            Set(ByVal value As FieldPositon)
                _approvingAuthorityPositionPartTow = value
            End Set
        End Property

        Public Property ApprovingAuthorityPositionPartOne As FieldPositon
            Get
                Return _approvingAuthorityPositionPartOne
            End Get
            Set(ByVal value As FieldPositon)
                _approvingAuthorityPositionPartOne = value
            End Set
        End Property

        ''' <summary>
        ''' Course type, level and name are three separate positions, which the constructor receives
        ''' in name, level, type order.
        ''' </summary>
        Public Property CourseTypePosition As FieldPositon
            Get
                Return _courseTypePosition
            End Get
            Set(ByVal value As FieldPositon)
                _courseTypePosition = value
            End Set
        End Property

        Public Property CourseLevelPosition As FieldPositon
            Get
                Return _courseLevelPosition
            End Get
            Set(ByVal value As FieldPositon)
                _courseLevelPosition = value
            End Set
        End Property

        Public Property CourseNamePosition As FieldPositon
            Get
                Return _courseNamePosition
            End Get
            Set(ByVal value As FieldPositon)
                _courseNamePosition = value
            End Set
        End Property

        ''' <summary>
        ''' The identification document supplies three positions: date, local and number. The
        ''' constructor receives them in number, local, date order.
        ''' </summary>
        Public Property IdentificationDocumentDatePosition As FieldPositon
            Get
                Return _identificationDocumentDatePosition
            End Get
            Set(ByVal value As FieldPositon)
                _identificationDocumentDatePosition = value
            End Set
        End Property

        Public Property IdentificationDocumentLocalPosition As FieldPositon
            Get
                Return _identificationDocumentLocalPosition
            End Get
            Set(ByVal value As FieldPositon)
                _identificationDocumentLocalPosition = value
            End Set
        End Property

        Public Property IdentificationDocumentNumberPosition As FieldPositon
            Get
                Return _identificationDocumentNumberPosition
            End Get
            Set(ByVal value As FieldPositon)
                _identificationDocumentNumberPosition = value
            End Set
        End Property

        ''' <summary>
        ''' Like the other positions, this one is read/write, so a caller can replace it after
        ''' construction without touching any other field.
        ''' </summary>
        Public Property BirthDatePosition As FieldPositon
            Get
                Return _birthDatePosition
            End Get
            Set(ByVal value As FieldPositon)
                _birthDatePosition = value
            End Set
        End Property

        ''' <summary>
        ''' Town and parish are stored as two independent positions, and setting one never affects
        ''' the other.
        ''' </summary>
        Public Property TownPosition As FieldPositon
            Get
                Return _townPosition
            End Get
            Set(ByVal value As FieldPositon)
                _townPosition = value
            End Set
        End Property

        Public Property ParishPosition As FieldPositon
            Get
                Return _parishPosition
            End Get
            Set(ByVal value As FieldPositon)
                _parishPosition = value
            End Set
        End Property

        ''' <summary>
        ''' Name is the last property listed but the first FieldPositon parameter of the
        ''' constructor.
        ''' </summary>
        Public Property NamePosition As FieldPositon
            Get
                Return _namePosition
            End Get
            Set(ByVal value As FieldPositon)
                _namePosition = value
            End Set
        End Property

        ''' <summary>
        ''' Backing fields are declared in the same order as the constructor's parameters. Only the
        ''' constructor and the property accessors above touch them.
        ''' </summary>
        Private _pkConfiguracaoImpressaoDiploma As Integer
        Private _namePosition As FieldPositon
        Private _parishPosition As FieldPositon
        Private _townPosition As FieldPositon
        Private _birthDatePosition As FieldPositon
        Private _identificationDocumentNumberPosition As FieldPositon
        Private _identificationDocumentLocalPosition As FieldPositon
        Private _identificationDocumentDatePosition As FieldPositon
        Private _courseNamePosition As FieldPositon
        Private _courseLevelPosition As FieldPositon
        Private _courseTypePosition As FieldPositon
        Private _approvingAuthorityPositionPartOne As FieldPositon
        Private _approvingAuthorityPositionPartTow As FieldPositon
        Private _finalAverageNumericPosition As FieldPositon
        Private _finalAverageTextPosition As FieldPositon
        Private _schoolNamePosition As FieldPositon
        Private _dateOfConclusionPositionDay As FieldPositon
        Private _dateOfConclusionPositionMounth As FieldPositon
        Private _dateOfConclusionPositionYear As FieldPositon
        Private _sheetPosition As FieldPositon
        Private _certificateNumberPosition As FieldPositon
        Private _academicYearPosition As FieldPositon
        Private _seriePosition As FieldPositon

        ''' <summary>
        ''' Twenty-two of the 23 parameters share the type FieldPositon, so the compiler cannot
        ''' catch two swapped positional arguments. Passing them by name, for example
        ''' namePosition:=value, keeps each value in its intended field.
        ''' </summary>
        Public Sub New(ByVal id As Integer, ByVal namePosition As FieldPositon, ByVal parishPosition As FieldPositon,
                       ByVal townPosition As FieldPositon, ByVal birthDatePosition As FieldPositon,
                       ByVal identificationDocumentNumberPosition As FieldPositon, ByVal identificationDocumentLocalPosition As FieldPositon, ByVal identificationDocumentDatePosition As FieldPositon,
                       ByVal courseNamePosition As FieldPositon, ByVal courseLevelPosition As FieldPositon, ByVal courseTypePosition As FieldPositon,
                       ByVal approvingAuthorityPositionPartOne As FieldPositon, ByVal approvingAuthorityPositionPartTow As FieldPositon, ByVal finalAverageNumericPosition As FieldPositon, ByVal finalAverageTextPosition As FieldPositon,
                       ByVal schoolNamePosition As FieldPositon, ByVal dateOfConclusionPositionDay As FieldPositon,
                       ByVal dateOfConclusionPositionMounth As FieldPositon, ByVal dateOfConclusionPositionYear As FieldPositon, ByVal sheetPosition As FieldPositon,
                       ByVal certificateNumberPosition As FieldPositon, ByVal academicYearPosition As FieldPositon,
                       ByVal seriePosition As FieldPositon
                       )
            ' Assignments target the underscore fields directly. That matters because Visual Basic
            ' ignores case: namePosition and NamePosition are the same name here, so writing to
            ' the property without Me. would assign the parameter to itself.
            _namePosition = namePosition
            _parishPosition = parishPosition
            _townPosition = townPosition
            _pkConfiguracaoImpressaoDiploma = id
            _identificationDocumentNumberPosition = identificationDocumentNumberPosition
            _identificationDocumentLocalPosition = identificationDocumentLocalPosition
            _identificationDocumentDatePosition = identificationDocumentDatePosition
            _courseNamePosition = courseNamePosition
            _courseLevelPosition = courseLevelPosition
            _courseTypePosition = courseTypePosition
            _approvingAuthorityPositionPartOne = approvingAuthorityPositionPartOne
            _approvingAuthorityPositionPartTow = approvingAuthorityPositionPartTow
            _finalAverageNumericPosition = finalAverageNumericPosition
            _finalAverageTextPosition = finalAverageTextPosition
            _schoolNamePosition = schoolNamePosition
            _dateOfConclusionPositionDay = dateOfConclusionPositionDay
            _dateOfConclusionPositionMounth = dateOfConclusionPositionMounth
            _dateOfConclusionPositionYear = dateOfConclusionPositionYear
            _sheetPosition = sheetPosition
            _certificateNumberPosition = certificateNumberPosition
            _academicYearPosition = academicYearPosition
            _seriePosition = seriePosition

            ' _birthDatePosition is set last and apart from the rest, although its parameter comes
            ' fifth. Each line writes a distinct field and none reads another, so its place in the
            ' sequence changes nothing.
            _birthDatePosition = birthDatePosition
        End Sub
    End Class

End Namespace
