' Maps the M_LinhaMatriculaRegistoAvaliacao table to an ActiveRecord class and gives it a strongly
' typed collection. The table schema is built once, on first use, and registered with the
' "SubSonicProvider" data provider, so queries and the positional column accessors can find it.
' Nullable columns are exposed as non-nullable properties that return a fixed fallback when the
' column is null. A companion HasValue property on each of these reports or changes whether the
' column is null. The shared Insert and Update methods fill a new instance and save it under the
' current web user's name, or the thread principal's name outside a web request. The collection's
' Filter method prunes items in memory against the collection's stored Where conditions.
Option Strict On
Option Explicit On 

Imports System
Imports SubSonic
Imports SubSonic.Utilities
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Reflection
Imports System.Xml.Serialization


Namespace DAL

    ''' <summary>
    ''' Strongly-typed collection for the LinhaMatriculaRegistoAvaliacao class.
    ''' </summary>
    <Serializable()> _
    Public Class LinhaMatriculaRegistoAvaliacaoCollection
        Inherits ActiveList(Of LinhaMatriculaRegistoAvaliacao, LinhaMatriculaRegistoAvaliacaoCollection)

        ''' <summary>
        ''' Creates an empty collection, which is then loaded or given conditions through the
        ''' inherited ActiveList members.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Removes, in place, every item that fails an Equals condition in the inherited wheres
        ''' list, and returns this same collection so calls can be chained. Other comparison types
        ''' are not evaluated, so an item is never removed for them.
        ''' </summary>
        Public Function Filter() As LinhaMatriculaRegistoAvaliacaoCollection

            ' Walks from the last index down to zero, so removing an item does not shift any index
            ' that has still to be visited.
            For i As Integer = Me.Count - 1 To 0 Step -1

                Dim item As LinhaMatriculaRegistoAvaliacao = Me.Item(i)

                ' The first condition that fails removes the item, so later conditions are not
                ' checked for it.
                For Each where As Where In Me.wheres

                    ' Reset for each condition, so one failed condition decides removal for this
                    ' item on its own.
                    Dim remove As Boolean = False

                    ' Property lookup by name ignores case, so where.ColumnName may be the database
                    ' column name, such as "FK_LinhaMatricula".
                    Dim prop As PropertyInfo = item.[GetType]().GetProperty(where.ColumnName, BindingFlags.IgnoreCase Or BindingFlags.Public Or BindingFlags.Instance)

                    If prop.CanRead Then

                        ' Reads the boxed property value through reflection. A nullable column
                        ' surfaces through its property's fallback, so a null Nota compares as
                        ' 0.0.
                        Dim value As Object = prop.GetValue(item, Nothing)

                        Select Case where.Comparison

                            Case Comparison.Equals

                                ' The value is matched with Object.Equals, which needs the same
                                ' runtime type. A Where value of Long 5 does not match an Integer
                                ' property holding 5, so the item is removed.
                                If Not value.Equals(where.ParameterValue) Then

                                    remove = True

                                End If

                                Exit Select
                        End Select

                    End If

                    If remove Then

                        Me.Remove(item)

                        ' Leaves the condition loop because this item is already gone; the outer
                        ' loop continues with the next lower index.
                        Exit For
                    End If
                Next
            Next

            Return Me

        End Function

    End Class

    ''' <summary>
    ''' This is an ActiveRecord class which wraps the M_LinhaMatriculaRegistoAvaliacao table.
    ''' </summary>
    <Serializable()> _
    Public Class LinhaMatriculaRegistoAvaliacao
        Inherits ActiveRecord(Of LinhaMatriculaRegistoAvaliacao)

        ''' <summary>
        ''' Builds a new, unsaved record with the defaults applied by SetDefaults. It is marked new,
        ''' so Save inserts it.
        ''' </summary>
        Public Sub New()
            SetSQLProps()
            InitSetDefaults()            
			MarkNew() 
        End Sub

        ''' <summary>
        ''' Applies the database column defaults through ForceDefaults only when asked. With False,
        ''' no defaults are set at all, unlike the parameterless constructor. It is marked new
        ''' either way.
        ''' </summary>
        Public Sub New(ByVal useDatabaseDefaults As Boolean)
            SetSQLProps()
            If useDatabaseDefaults Then
                ForceDefaults()
            End If
            MarkNew()
        End Sub

        Private Sub InitSetDefaults()
            SetDefaults()            

        End Sub

        ''' <summary>
        ''' Loads the row whose primary key equals keyID. It does not call MarkNew, unlike the two
        ''' constructors above.
        ''' </summary>
        Public Sub New(ByVal keyID As Object)
            SetSQLProps()
            InitSetDefaults()
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads a row by matching the named column against the given value, after the schema and
        ''' defaults are set up.
        ''' </summary>
        Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
            SetSQLProps()
            InitSetDefaults()
            LoadByParam(columnName, columnValue)
        End Sub

        ''' <summary>
        ''' Runs on every constructor so that the schema exists before any column value is set or
        ''' read.
        ''' </summary>
        Protected Shared Sub SetSQLProps()
            GetTableSchema()
        End Sub

        ''' <summary>
        ''' Shared entry point to the table schema. It builds the schema on first access, so
        ''' CreateQuery and the column accessors work even before any instance has been made.
        ''' </summary>
        Public Overloads Shared ReadOnly Property Schema() As TableSchema.Table
            Get
                If BaseSchema Is Nothing Then
                    SetSQLProps()
                End If
                Return BaseSchema
            End Get
        End Property

        ''' <summary>
        ''' The IsSchemaInitialized guard means the columns are declared only once. Later calls are
        ''' no-ops, and the schema is not registered again.
        ''' </summary>
        Private Shared Sub GetTableSchema()
            If Not IsSchemaInitialized Then
                'Schema declaration
                Dim schema As TableSchema.Table = New TableSchema.Table("M_LinhaMatriculaRegistoAvaliacao", TableType.Table, DataService.GetInstance("SubSonicProvider"))
                schema.Columns = New TableSchema.TableColumnCollection()
                schema.SchemaName = "dbo"
                'columns

                Dim colvarPkLinhaMatriculaRegistoAvaliacao As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                ' Column order matters. The shared *Column properties below fetch columns by
                ' position, from 0 for this key through 6 for FK_Professor, so adding or
                ' reordering columns here must be matched there.
                colvarPkLinhaMatriculaRegistoAvaliacao.ColumnName = "PK_LinhaMatriculaRegistoAvaliacao"
                colvarPkLinhaMatriculaRegistoAvaliacao.DataType = DbType.Int32
                colvarPkLinhaMatriculaRegistoAvaliacao.MaxLength = 0
                ' Marked auto-increment, so the database supplies this key on insert.
                colvarPkLinhaMatriculaRegistoAvaliacao.AutoIncrement = True
                colvarPkLinhaMatriculaRegistoAvaliacao.IsNullable = False
                colvarPkLinhaMatriculaRegistoAvaliacao.IsPrimaryKey = True
                colvarPkLinhaMatriculaRegistoAvaliacao.IsForeignKey = False
                colvarPkLinhaMatriculaRegistoAvaliacao.IsReadOnly = False

                schema.Columns.Add(colvarPkLinhaMatriculaRegistoAvaliacao)

                Dim colvarFkLinhaMatricula As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                ' The ColumnName strings declared here must match the names in the Columns
                ' structure, since values are read and written by those names.
                colvarFkLinhaMatricula.ColumnName = "FK_LinhaMatricula"
                colvarFkLinhaMatricula.DataType = DbType.Int32
                colvarFkLinhaMatricula.MaxLength = 0
                colvarFkLinhaMatricula.AutoIncrement = False
                colvarFkLinhaMatricula.IsNullable = True
                colvarFkLinhaMatricula.IsPrimaryKey = False
                colvarFkLinhaMatricula.IsForeignKey = True
                colvarFkLinhaMatricula.IsReadOnly = False
                ' Links this foreign key to M_LinhaMatricula. FK_Professor below sets no
                ' ForeignKeyTableName, because it is declared as not a foreign key.
                colvarFkLinhaMatricula.ForeignKeyTableName = "M_LinhaMatricula"
                schema.Columns.Add(colvarFkLinhaMatricula)

                Dim colvarDataAvaliacao As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                colvarDataAvaliacao.ColumnName = "DataAvaliacao"
                colvarDataAvaliacao.DataType = DbType.DateTime
                colvarDataAvaliacao.MaxLength = 0
                colvarDataAvaliacao.AutoIncrement = False
                colvarDataAvaliacao.IsNullable = True
                colvarDataAvaliacao.IsPrimaryKey = False
                colvarDataAvaliacao.IsForeignKey = False
                colvarDataAvaliacao.IsReadOnly = False

                schema.Columns.Add(colvarDataAvaliacao)

                Dim colvarTipoAvaliacao As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                colvarTipoAvaliacao.ColumnName = "TipoAvaliacao"
                colvarTipoAvaliacao.DataType = DbType.AnsiString
                ' Both text columns are AnsiString with a maximum length of 255.
                colvarTipoAvaliacao.MaxLength = 255
                colvarTipoAvaliacao.AutoIncrement = False
                colvarTipoAvaliacao.IsNullable = True
                colvarTipoAvaliacao.IsPrimaryKey = False
                colvarTipoAvaliacao.IsForeignKey = False
                colvarTipoAvaliacao.IsReadOnly = False

                schema.Columns.Add(colvarTipoAvaliacao)

                Dim colvarNota As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                colvarNota.ColumnName = "Nota"
                colvarNota.DataType = DbType.Double
                colvarNota.MaxLength = 0
                colvarNota.AutoIncrement = False
                colvarNota.IsNullable = True
                colvarNota.IsPrimaryKey = False
                colvarNota.IsForeignKey = False
                colvarNota.IsReadOnly = False

                schema.Columns.Add(colvarNota)

                Dim colvarComentarios As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                colvarComentarios.ColumnName = "Comentarios"
                colvarComentarios.DataType = DbType.AnsiString
                colvarComentarios.MaxLength = 255
                colvarComentarios.AutoIncrement = False
                colvarComentarios.IsNullable = True
                colvarComentarios.IsPrimaryKey = False
                colvarComentarios.IsForeignKey = False
                colvarComentarios.IsReadOnly = False

                schema.Columns.Add(colvarComentarios)

                Dim colvarFkProfessor As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                colvarFkProfessor.ColumnName = "FK_Professor"
                colvarFkProfessor.DataType = DbType.Int32
                colvarFkProfessor.MaxLength = 0
                colvarFkProfessor.AutoIncrement = False
                colvarFkProfessor.IsNullable = True
                colvarFkProfessor.IsPrimaryKey = False
                colvarFkProfessor.IsForeignKey = False
                colvarFkProfessor.IsReadOnly = False

                schema.Columns.Add(colvarFkProfessor)

                ' Stored as BaseSchema before registration, which is what the Schema property
                ' checks for Nothing on later calls.
                BaseSchema = schema
                ' add this schema to the provider
                ' so we can query it later
                DataService.Providers("SubSonicProvider").AddSchema("M_LinhaMatriculaRegistoAvaliacao", schema)
            End If
        End Sub

        ''' <summary>
        ''' Starts a Query against this table, building the schema first if needed.
        ''' </summary>
        Public Shared Function CreateQuery() As Query
            Return New Query(Schema)
        End Function

#Region "Props"

        <XmlAttribute("Pk_LinhaMatriculaRegistoAvaliacao")> _
        Public Property Pk_LinhaMatriculaRegistoAvaliacao() As Integer
            Get
                ' The primary key is read as a plain Integer with no null handling, since the
                ' column is declared non-nullable.
                Return GetColumnValue(Of Integer)(Columns.Pk_LinhaMatriculaRegistoAvaliacao)
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Pk_LinhaMatriculaRegistoAvaliacao, value)
            End Set
        End Property

        <XmlAttribute("Fk_LinhaMatricula")> _
        Public Property Fk_LinhaMatricula() As Integer
            Get
                ' A null FK_LinhaMatricula is returned as 0, so 0 cannot be told apart from null
                ' here. Use Fk_LinhaMatriculaHasValue to tell them apart.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_LinhaMatricula)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_LinhaMatricula, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Fk_LinhaMatriculaHasValue() As Boolean
            Get
                If (GetColumnValue(Of Integer?)(Columns.Fk_LinhaMatricula).HasValue) Then
                    Return True
                Else 
                    Return false
                End If
            End Get
            Set(ByVal value As Boolean)
                ' The current value is read first so that setting True can tell whether the column
                ' is currently null.
                Dim v As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_LinhaMatricula)
                If (Not value) Then
                    ' Setting value to Null/Nothing
                    SetColumnValue(Columns.Fk_LinhaMatricula, Nothing)
                ELSE
                    ' True only writes when the column is null. For example, if the column is
                    ' null, setting this to True stores 0, after which the getter returns 0 and
                    ' this flag reads True. If the column already holds 7, it stays 7.
                    If (value AND (NOT v.HasValue)) Then
                        ' Nothing to Nothing doesn't cause a change
                        ' So set it to the default value when going from no value to a value
                        SetColumnValue(Columns.Fk_LinhaMatricula, 0)
                    End If
                End If

            End Set
        End Property

        <XmlAttribute("DataAvaliacao")> _
        Public Property DataAvaliacao() As DateTime
            Get
                ' A null DataAvaliacao is returned as the fixed fallback date built below rather
                ' than Nothing. Callers should check DataAvaliacaoHasValue rather than compare
                ' against that date.
                Dim result As DateTime? = GetColumnValue(Of DateTime?)(Columns.DataAvaliacao)
                If Not result.HasValue Then
                    Dim defaultDate As DateTime = new DateTime(1900,1,1)
                    Return defaultDate
                End If
                Return result.Value
            End Get
            Set(ByVal value As DateTime)
                SetColumnValue(Columns.DataAvaliacao, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property DataAvaliacaoHasValue() As Boolean
            Get
                If (GetColumnValue(Of DateTime?)(Columns.DataAvaliacao).HasValue) Then
                    Return True
                Else 
                    Return false
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim v As DateTime? = GetColumnValue(Of DateTime?)(Columns.DataAvaliacao)
                If (Not value) Then
                    ' Setting value to Null/Nothing
                    SetColumnValue(Columns.DataAvaliacao, Nothing)
                ELSE
                    ' When the column goes from null to having a value, the same fallback date the
                    ' getter returns is stored, so the getter's result does not change but the
                    ' column is no longer null.
                    If (value AND (NOT v.HasValue)) Then
                        ' Nothing to Nothing doesn't cause a change
                        ' So set it to the default value when going from no value to a value
                        SetColumnValue(Columns.DataAvaliacao, new DateTime(1900,1,1))
                    End If
                End If

            End Set
        End Property

        <XmlAttribute("TipoAvaliacao")> _
        Public Property TipoAvaliacao() As String
            Get
                ' String columns are returned as stored, so a null column gives Nothing, and these
                ' have no HasValue companion.
                Return GetColumnValue(Of String)(Columns.TipoAvaliacao)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.TipoAvaliacao, value)
            End Set
        End Property

        <XmlAttribute("Nota")> _
        Public Property Nota() As Double
            Get
                ' A null Nota reads as 0.0, so an ungraded row and a grade of zero look the same
                ' through this property.
                Dim result As Double? = GetColumnValue(Of Double?)(Columns.Nota)
                If Not result.HasValue Then
                    Return 0.0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Double)
                SetColumnValue(Columns.Nota, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property NotaHasValue() As Boolean
            Get
                If (GetColumnValue(Of Double?)(Columns.Nota).HasValue) Then
                    Return True
                Else 
                    Return false
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim v As Double? = GetColumnValue(Of Double?)(Columns.Nota)
                If (Not value) Then
                    ' Setting value to Null/Nothing
                    SetColumnValue(Columns.Nota, Nothing)
                ELSE
                    ' Going from null to having a value stores 0, matching the getter's fallback.
                    If (value AND (NOT v.HasValue)) Then
                        ' Nothing to Nothing doesn't cause a change
                        ' So set it to the default value when going from no value to a value
                        SetColumnValue(Columns.Nota, 0)
                    End If
                End If

            End Set
        End Property

        <XmlAttribute("Comentarios")> _
        Public Property Comentarios() As String
            Get
                Return GetColumnValue(Of String)(Columns.Comentarios)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Comentarios, value)
            End Set
        End Property

        <XmlAttribute("Fk_Professor")> _
        Public Property Fk_Professor() As Integer
            Get
                ' A null FK_Professor is returned as 0, the same as FK_LinhaMatricula.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Professor)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_Professor, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Fk_ProfessorHasValue() As Boolean
            Get
                If (GetColumnValue(Of Integer?)(Columns.Fk_Professor).HasValue) Then
                    Return True
                Else 
                    Return false
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim v As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Professor)
                If (Not value) Then
                    ' Setting value to Null/Nothing
                    SetColumnValue(Columns.Fk_Professor, Nothing)
                ELSE
                    ' Turning the flag on for a null FK_Professor stores 0. If the column already
                    ' has a value, it is left as it is.
                    If (value AND (NOT v.HasValue)) Then
                        ' Nothing to Nothing doesn't cause a change
                        ' So set it to the default value when going from no value to a value
                        SetColumnValue(Columns.Fk_Professor, 0)
                    End If
                End If

            End Set
        End Property

#End Region

#Region "ForeignKey Properties"
	
        ''' <summary>
        ''' Returns a LinhaMatricula ActiveRecord object related to this LinhaMatriculaRegistoAvaliacao
        ''' </summary>
        Public property LinhaMatricula() As LinhaMatricula
            Get
                ' Calls LinhaMatricula.FetchByID on every read, using the current foreign key. A
                ' null FK_LinhaMatricula reaches it as 0.
                Return LinhaMatricula.FetchByID(Me.Fk_LinhaMatricula)
            End Get
            Set
                ' Assigning a related record copies its primary key into FK_LinhaMatricula,
                ' addressing the column by its literal name rather than through Columns.
                SetColumnValue("FK_LinhaMatricula", value.Pk_LinhaMatricula)
            End Set
        End Property
		
#End Region

#Region "IsDirty, IsNew, IsValid"

		''' <summary>
		''' Inserts a record, can be used with the Object Data Source
		''' </summary>
		Public Shared Sub Insert( _
			ByVal varFk_LinhaMatricula As Integer, _
			ByVal varDataAvaliacao As DateTime, _
			ByVal varTipoAvaliacao As String, _
			ByVal varNota As Double, _
			ByVal varComentarios As String, _
			ByVal varFk_Professor As Integer)
			' The parameterless constructor marks the record new, so the Save below inserts a row
			' and the database assigns its key.
			Dim item As LinhaMatriculaRegistoAvaliacao  = New LinhaMatriculaRegistoAvaliacao()

			' Every column is written from a non-nullable parameter, so Insert cannot store null.
			' For example, passing 0 for varFk_LinhaMatricula stores 0, not null.
			item.Fk_LinhaMatricula = varFk_LinhaMatricula
			
			item.DataAvaliacao = varDataAvaliacao
			
			item.TipoAvaliacao = varTipoAvaliacao
			
			item.Nota = varNota
			
			item.Comentarios = varComentarios
			
			item.Fk_Professor = varFk_Professor
			
	
			
			' The audit user name passed to Save comes from the web request's user when one
			' exists, and otherwise from the current thread's principal.
			If System.Web.HttpContext.Current Is Nothing Then
				item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
			Else
				item.Save(System.Web.HttpContext.Current.User.Identity.Name)
			End If

		End Sub

		''' <summary>
		''' Updates a record, can be used with the Object Data Source
		''' </summary>
		Public Shared Sub Update( _
			ByVal varPk_LinhaMatriculaRegistoAvaliacao As Integer, _
			ByVal varFk_LinhaMatricula As Integer, _
			ByVal varDataAvaliacao As DateTime, _
			ByVal varTipoAvaliacao As String, _
			ByVal varNota As Double, _
			ByVal varComentarios As String, _
			ByVal varFk_Professor As Integer)
			' A fresh instance is filled with all values rather than loaded first, so every column
			' of the row is overwritten, including with 0 where a null was stored before.
			Dim item As LinhaMatriculaRegistoAvaliacao  = New LinhaMatriculaRegistoAvaliacao()

			item.Pk_LinhaMatriculaRegistoAvaliacao = varPk_LinhaMatriculaRegistoAvaliacao
			
			item.Fk_LinhaMatricula = varFk_LinhaMatricula
			
			item.DataAvaliacao = varDataAvaliacao
			
			item.TipoAvaliacao = varTipoAvaliacao
			
			item.Nota = varNota
			
			item.Comentarios = varComentarios
			
			item.Fk_Professor = varFk_Professor
			
	    
			' Clearing IsNew makes Save update the row identified by
			' varPk_LinhaMatriculaRegistoAvaliacao instead of inserting a new one. It must be done
			' before Save.
			item.IsNew = False
			
			' The same user-name choice as in Insert is used when saving.
			If System.Web.HttpContext.Current Is Nothing Then
				item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
			Else
				item.Save(System.Web.HttpContext.Current.User.Identity.Name)
			End If
		End Sub

#End Region

#Region "Columns Struct"
		Public Shared ReadOnly Property Pk_LinhaMatriculaRegistoAvaliacaoColumn() As TableSchema.TableColumn
			Get
				' Positional lookup into the columns added in GetTableSchema; index 0 is the
				' primary key.
				Return Schema.Columns(0)
			End Get
		End Property
		
		Public Shared ReadOnly Property Fk_LinhaMatriculaColumn() As TableSchema.TableColumn
			Get
				' Index 1 is FK_LinhaMatricula in the declaration order above.
				Return Schema.Columns(1)
			End Get
		End Property
		
		Public Shared ReadOnly Property DataAvaliacaoColumn() As TableSchema.TableColumn
			Get
				' Index 2 is DataAvaliacao.
				Return Schema.Columns(2)
			End Get
		End Property
		
		Public Shared ReadOnly Property TipoAvaliacaoColumn() As TableSchema.TableColumn
			Get
				' Index 3 is TipoAvaliacao.
				Return Schema.Columns(3)
			End Get
		End Property
		
		Public Shared ReadOnly Property NotaColumn() As TableSchema.TableColumn
			Get
				' Index 4 is Nota.
				Return Schema.Columns(4)
			End Get
		End Property
		
		Public Shared ReadOnly Property ComentariosColumn() As TableSchema.TableColumn
			Get
				' Index 5 is Comentarios.
				Return Schema.Columns(5)
			End Get
		End Property
		
		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				' Index 6 is FK_Professor, the last column declared.
				Return Schema.Columns(6)
			End Get
		End Property
		
		''' <summary>
		''' Holds the database column names as shared strings. These are the names every property
		''' getter and setter passes to GetColumnValue and SetColumnValue.
		''' </summary>
		Public Structure Columns
		
			 Public x As Integer
			 ''' <summary>
			 ''' The shared names use the database spelling, such as "PK_" and "FK_". Their values
			 ''' must stay equal to the ColumnName strings set in GetTableSchema.
			 ''' </summary>
			 Public Shared Pk_LinhaMatriculaRegistoAvaliacao As String = "PK_LinhaMatriculaRegistoAvaliacao"
			 Public Shared Fk_LinhaMatricula As String = "FK_LinhaMatricula"
			 Public Shared DataAvaliacao As String = "DataAvaliacao"
			 Public Shared TipoAvaliacao As String = "TipoAvaliacao"
			 Public Shared Nota As String = "Nota"
			 Public Shared Comentarios As String = "Comentarios"
			 Public Shared Fk_Professor As String = "FK_Professor"
			
		End Structure

#End Region
		
End Class
End Namespace
