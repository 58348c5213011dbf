Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_SumariosFaltaSalaDeEstudos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SumariosFaltaSalaDeEstudo
		Inherits ActiveRecord(Of SumariosFaltaSalaDeEstudo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank absence record. The schema is ensured first, then SetDefaults applies
		''' default column values, and MarkNew makes a later save insert a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. With useDatabaseDefaults True, ForceDefaults applies the database
		''' defaults; with False, no defaults are set. The record is marked new either way.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared default step for the parameterless and loading constructors. It must follow
		''' SetSQLProps because defaults are applied to the schema's columns.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_SumariosFaltaSalaDeEstudo equals keyID. The object is not marked
		''' new, so saving it updates that row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. For example, Columns.TipoFaltaSalaDeEstudo with a string
		''' value loads a row whose TipoFaltaSalaDeEstudo matches it. Names taken from Columns keep
		''' the database spelling.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Entry point used by every constructor and by the Schema property, so the schema is
		''' always built before any field access.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily, so the shared members below can be used without first creating
		''' an instance.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Describes nine columns once per type and stores the result in BaseSchema and in the
		''' provider. The IsSchemaInitialized guard prevents a second build. Each column's position
		''' in the collection comes from the order of these Add calls.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Uses the same provider name as SumariosActividadesNaoLectivasPresenca, so both
				' tables resolve through one configured provider.
				Dim schema As New TableSchema.Table("P_SumariosFaltaSalaDeEstudos", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_SumariosFaltaSalaDeEstudo As New TableSchema.TableColumn(schema)
				colvarPk_SumariosFaltaSalaDeEstudo.ColumnName = "PK_SumariosFaltaSalaDeEstudo"
				colvarPk_SumariosFaltaSalaDeEstudo.DataType = DbType.Int32
				colvarPk_SumariosFaltaSalaDeEstudo.MaxLength = 0
				' The key is generated by the database. A new record has no meaningful key until
				' it has been saved.
				colvarPk_SumariosFaltaSalaDeEstudo.AutoIncrement = True
				colvarPk_SumariosFaltaSalaDeEstudo.IsNullable = False
				colvarPk_SumariosFaltaSalaDeEstudo.IsPrimaryKey = True
				colvarPk_SumariosFaltaSalaDeEstudo.IsForeignKey = False
				colvarPk_SumariosFaltaSalaDeEstudo.IsReadOnly = False
				schema.Columns.Add(colvarPk_SumariosFaltaSalaDeEstudo)

				' Nullable date. The DataSumario property turns a null here into 1 January 1900.
				Dim colvarDataSumario As New TableSchema.TableColumn(schema)
				colvarDataSumario.ColumnName = "DataSumario"
				colvarDataSumario.DataType = DbType.DateTime
				colvarDataSumario.MaxLength = 0
				colvarDataSumario.AutoIncrement = False
				colvarDataSumario.IsNullable = True
				colvarDataSumario.IsPrimaryKey = False
				colvarDataSumario.IsForeignKey = False
				colvarDataSumario.IsReadOnly = False
				schema.Columns.Add(colvarDataSumario)

				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = False
				colvarFk_Aluno.IsReadOnly = False
				schema.Columns.Add(colvarFk_Aluno)

				Dim colvarFk_DisciplinaSalaDeEstudo As New TableSchema.TableColumn(schema)
				colvarFk_DisciplinaSalaDeEstudo.ColumnName = "FK_DisciplinaSalaDeEstudo"
				colvarFk_DisciplinaSalaDeEstudo.DataType = DbType.Int32
				colvarFk_DisciplinaSalaDeEstudo.MaxLength = 0
				colvarFk_DisciplinaSalaDeEstudo.AutoIncrement = False
				colvarFk_DisciplinaSalaDeEstudo.IsNullable = True
				colvarFk_DisciplinaSalaDeEstudo.IsPrimaryKey = False
				colvarFk_DisciplinaSalaDeEstudo.IsForeignKey = False
				colvarFk_DisciplinaSalaDeEstudo.IsReadOnly = False
				schema.Columns.Add(colvarFk_DisciplinaSalaDeEstudo)

				Dim colvarFk_SumariosSalaDeEstudo As New TableSchema.TableColumn(schema)
				colvarFk_SumariosSalaDeEstudo.ColumnName = "FK_SumariosSalaDeEstudo"
				colvarFk_SumariosSalaDeEstudo.DataType = DbType.Int32
				colvarFk_SumariosSalaDeEstudo.MaxLength = 0
				colvarFk_SumariosSalaDeEstudo.AutoIncrement = False
				colvarFk_SumariosSalaDeEstudo.IsNullable = True
				colvarFk_SumariosSalaDeEstudo.IsPrimaryKey = False
				colvarFk_SumariosSalaDeEstudo.IsForeignKey = False
				colvarFk_SumariosSalaDeEstudo.IsReadOnly = False
				schema.Columns.Add(colvarFk_SumariosSalaDeEstudo)

				' HoraFim is added before HoraInicio. As a result, HoraFimColumn is index 5 and
				' HoraInicioColumn is index 6, the reverse of the usual start-then-end order.
				Dim colvarHoraFim As New TableSchema.TableColumn(schema)
				colvarHoraFim.ColumnName = "HoraFim"
				colvarHoraFim.DataType = DbType.String
				colvarHoraFim.MaxLength = 0
				colvarHoraFim.AutoIncrement = False
				colvarHoraFim.IsNullable = True
				colvarHoraFim.IsPrimaryKey = False
				colvarHoraFim.IsForeignKey = False
				colvarHoraFim.IsReadOnly = False
				schema.Columns.Add(colvarHoraFim)

				Dim colvarHoraInicio As New TableSchema.TableColumn(schema)
				colvarHoraInicio.ColumnName = "HoraInicio"
				colvarHoraInicio.DataType = DbType.String
				colvarHoraInicio.MaxLength = 0
				colvarHoraInicio.AutoIncrement = False
				colvarHoraInicio.IsNullable = True
				colvarHoraInicio.IsPrimaryKey = False
				colvarHoraInicio.IsForeignKey = False
				colvarHoraInicio.IsReadOnly = False
				schema.Columns.Add(colvarHoraInicio)

				' Free text column. No set of allowed absence types is enforced in this class.
				Dim colvarTipoFaltaSalaDeEstudo As New TableSchema.TableColumn(schema)
				colvarTipoFaltaSalaDeEstudo.ColumnName = "TipoFaltaSalaDeEstudo"
				colvarTipoFaltaSalaDeEstudo.DataType = DbType.String
				colvarTipoFaltaSalaDeEstudo.MaxLength = 0
				colvarTipoFaltaSalaDeEstudo.AutoIncrement = False
				colvarTipoFaltaSalaDeEstudo.IsNullable = True
				colvarTipoFaltaSalaDeEstudo.IsPrimaryKey = False
				colvarTipoFaltaSalaDeEstudo.IsForeignKey = False
				colvarTipoFaltaSalaDeEstudo.IsReadOnly = False
				schema.Columns.Add(colvarTipoFaltaSalaDeEstudo)

				' Added last, so FK_SalaDeEstudo sits at index 8, after the string columns rather
				' than with the other integer keys.
				Dim colvarFk_SalaDeEstudo As New TableSchema.TableColumn(schema)
				colvarFk_SalaDeEstudo.ColumnName = "FK_SalaDeEstudo"
				colvarFk_SalaDeEstudo.DataType = DbType.Int32
				colvarFk_SalaDeEstudo.MaxLength = 0
				colvarFk_SalaDeEstudo.AutoIncrement = False
				colvarFk_SalaDeEstudo.IsNullable = True
				colvarFk_SalaDeEstudo.IsPrimaryKey = False
				colvarFk_SalaDeEstudo.IsForeignKey = False
				colvarFk_SalaDeEstudo.IsReadOnly = False
				schema.Columns.Add(colvarFk_SalaDeEstudo)

				' Assigning BaseSchema satisfies the Schema property's Nothing check. AddSchema
				' registers the table with the provider under "P_SumariosFaltaSalaDeEstudos".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_SumariosFaltaSalaDeEstudos", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new SubSonic query for this table. Going through Schema guarantees the table
		''' description exists first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer because the key column is not nullable.
		''' </summary>
		<XmlAttribute("Pk_SumariosFaltaSalaDeEstudo")> _
		Public Property Pk_SumariosFaltaSalaDeEstudo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_SumariosFaltaSalaDeEstudo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_SumariosFaltaSalaDeEstudo, value)
			End Set
		End Property

		<XmlAttribute("DataSumario")> _
		Public Property DataSumario() As DateTime
			Get
				' A null date is returned as 1 January 1900, which is indistinguishable from a
				' stored 1900-01-01. DataSumarioHasValue exists for that distinction. The XML
				' attribute also receives the 1900 date when the column is null.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataSumario, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML. False stores null. True stores 1900-01-01 only if the column is
		''' null; an existing date is left as it is. Example: with DataSumario set to a real date,
		''' setting True changes nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
				If Not value Then
					SetColumnValue(Columns.DataSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataSumario, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A null student key reads as 0, the same as a stored 0. Use Fk_AlunoHasValue to tell them
		''' apart.
		''' </summary>
		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Aluno, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column. True writes 0 only over a null, so a stored student key is
		''' kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. Fk_DisciplinaSalaDeEstudoHasValue separates a null from a real 0.
		''' </summary>
		<XmlAttribute("Fk_DisciplinaSalaDeEstudo")> _
		Public Property Fk_DisciplinaSalaDeEstudo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaSalaDeEstudo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_DisciplinaSalaDeEstudo, value)
			End Set
		End Property

		''' <summary>
		''' Same null and 0 rules as Fk_AlunoHasValue, applied to FK_DisciplinaSalaDeEstudo.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DisciplinaSalaDeEstudoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaSalaDeEstudo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaSalaDeEstudo)
				If Not value Then
					SetColumnValue(Columns.Fk_DisciplinaSalaDeEstudo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_DisciplinaSalaDeEstudo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. Fk_SumariosSalaDeEstudoHasValue separates a null from a real 0.
		''' </summary>
		<XmlAttribute("Fk_SumariosSalaDeEstudo")> _
		Public Property Fk_SumariosSalaDeEstudo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SumariosSalaDeEstudo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_SumariosSalaDeEstudo, value)
			End Set
		End Property

		''' <summary>
		''' False stores null. True stores 0 only if the column is currently null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_SumariosSalaDeEstudoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SumariosSalaDeEstudo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SumariosSalaDeEstudo)
				If Not value Then
					SetColumnValue(Columns.Fk_SumariosSalaDeEstudo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_SumariosSalaDeEstudo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Times are plain strings, passed through without parsing. Nothing here checks that
		''' HoraFim is later than HoraInicio.
		''' </summary>
		<XmlAttribute("HoraFim")> _
		Public Property HoraFim() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraFim)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraFim, value)
			End Set
		End Property

		<XmlAttribute("HoraInicio")> _
		Public Property HoraInicio() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraInicio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraInicio, value)
			End Set
		End Property

		''' <summary>
		''' Stored exactly as given, with no validation or mapping to a fixed list.
		''' </summary>
		<XmlAttribute("TipoFaltaSalaDeEstudo")> _
		Public Property TipoFaltaSalaDeEstudo() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoFaltaSalaDeEstudo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoFaltaSalaDeEstudo, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. Check Fk_SalaDeEstudoHasValue before treating 0 as a real key.
		''' </summary>
		<XmlAttribute("Fk_SalaDeEstudo")> _
		Public Property Fk_SalaDeEstudo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SalaDeEstudo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_SalaDeEstudo, value)
			End Set
		End Property

		''' <summary>
		''' False stores null. True writes 0 only over a null value, keeping any existing key.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_SalaDeEstudoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SalaDeEstudo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SalaDeEstudo)
				If Not value Then
					SetColumnValue(Columns.Fk_SalaDeEstudo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_SalaDeEstudo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed columns are looked up by position. Indices 0 to 8 must match the Add order in
		''' GetTableSchema, otherwise these properties return the wrong column.
		''' </summary>
		Public Shared ReadOnly Property Pk_SumariosFaltaSalaDeEstudoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaSalaDeEstudoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SumariosSalaDeEstudoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property HoraFimColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property TipoFaltaSalaDeEstudoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8 is correct only while FK_SalaDeEstudo remains the last column added in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Fk_SalaDeEstudoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names exactly as the database spells them, with "PK" and "FK" capitalized. Use
		''' them for LoadByParam, queries and the GetColumnValue calls above.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present only because a Visual Basic Structure needs at least one instance member.
			''' All column names in this structure are Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_SumariosFaltaSalaDeEstudo As String = "PK_SumariosFaltaSalaDeEstudo"
			Public Shared DataSumario As String = "DataSumario"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_DisciplinaSalaDeEstudo As String = "FK_DisciplinaSalaDeEstudo"
			Public Shared Fk_SumariosSalaDeEstudo As String = "FK_SumariosSalaDeEstudo"
			Public Shared HoraFim As String = "HoraFim"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared TipoFaltaSalaDeEstudo As String = "TipoFaltaSalaDeEstudo"
			Public Shared Fk_SalaDeEstudo As String = "FK_SalaDeEstudo"
		End Structure
#End Region
	End Class
End Namespace
