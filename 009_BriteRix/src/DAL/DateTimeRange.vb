Namespace DAL
Public Class DateTimeRange

#Region "Properties"

    Private m_Start As DateTime
    Public Property Start() As DateTime
        Get
            Return m_Start
        End Get
        Set(ByVal value As DateTime)
            m_Start = value
        End Set
    End Property

    Private m_End As DateTime
    ''' <summary>
    ''' Brackets are needed because End is a keyword; nothing keeps End after Start.
    ''' </summary>
    Public Property [End]() As DateTime
        Get
            Return m_End
        End Get
        Set(ByVal value As DateTime)
            m_End = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Returns True if this instance overlaps test.
    ''' </summary>
    ''' <param name="test">Range to test.</param>
    ''' <returns>Boolean - True if ranges overlap.</returns>
    Public Function Intersects(ByVal test As DateTimeRange) As Boolean

        ' make sure this instance is valid, if not
        ' it can't intersect anything
        If Me.Start > Me.End OrElse test.Start > test.End Then Return False

        ' zero length ranges are treated as invalid
        ' no other considertion needed
        If Me.Start = Me.End OrElse test.Start = test.End Then Return False

        ' if the two starts or the two ends match then they overlap
        ' since we know that neither are zero length
        If Me.Start = test.Start OrElse Me.End = test.End Then Return True

        ' see if the start of the instance or the end of the 
        ' instance is between the start and end of the test range
        If Me.Start < test.Start Then
            ' Touching ranges do not overlap: 09:00-10:00 against 10:00-11:00 gives False, because
            ' Me.End must be strictly after test.Start.
            If Me.End > test.Start AndAlso Me.End < test.End Then Return True
            ' Me fully contains test here; equal ends already returned True.
            If Me.End > test.End Then Return True
        Else
            ' Reached only when Me.Start is after test.Start, since equal starts returned above.
            If test.End > Me.Start AndAlso test.End < Me.End Then Return True
            If test.End > Me.End Then Return True
        End If

        ' no intersections, return False
        Return False

    End Function

End Class
End Namespace
