Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_LogCtrAcessoSIGETratado table.
	''' </summary>
	<Serializable()> _
	Public Partial Class D_LogCtrAcessoSIGETratado
		Inherits ActiveRecord(Of D_LogCtrAcessoSIGETratado)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved record: the schema is set up, defaults are applied through
		''' InitSetDefaults, and the record is then marked new so that a save inserts it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Never calls SetDefaults. False applies no defaults at all, and True applies
		''' ForceDefaults in its place.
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
		''' Loads the row whose PK_LogCtrAcessoSIGETratado equals keyID. MarkNew is not called.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by the given column and value. The column name should be one of the strings in
		''' Columns.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Runs first in every constructor so the schema exists before base-class column access.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use when BaseSchema is still Nothing, so static members work
		''' without an instance.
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
		''' Runs once because of the IsSchemaInitialized guard. Column indexes follow the add order:
		''' Dia 0, FK_Pessoal 1, Horario 2, Entrada 3, Saida 4, PK_LogCtrAcessoSIGETratado 5. The
		''' typed column accessors depend on exactly these positions.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_LogCtrAcessoSIGETratado", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarDia As New TableSchema.TableColumn(schema)
				colvarDia.ColumnName = "Dia"
				colvarDia.DataType = DbType.DateTime
				colvarDia.MaxLength = 0
				colvarDia.AutoIncrement = False
				colvarDia.IsNullable = True
				colvarDia.IsPrimaryKey = False
				colvarDia.IsForeignKey = False
				colvarDia.IsReadOnly = False
				schema.Columns.Add(colvarDia)

				Dim colvarFk_Pessoal As New TableSchema.TableColumn(schema)
				colvarFk_Pessoal.ColumnName = "FK_Pessoal"
				colvarFk_Pessoal.DataType = DbType.Int32
				colvarFk_Pessoal.MaxLength = 0
				colvarFk_Pessoal.AutoIncrement = False
				colvarFk_Pessoal.IsNullable = True
				colvarFk_Pessoal.IsPrimaryKey = False
				' Despite its name, FK_Pessoal is declared in this schema as a plain nullable
				' integer, not as a foreign key.
				colvarFk_Pessoal.IsForeignKey = False
				colvarFk_Pessoal.IsReadOnly = False
				schema.Columns.Add(colvarFk_Pessoal)

				Dim colvarHorario As New TableSchema.TableColumn(schema)
				colvarHorario.ColumnName = "Horario"
				' Horario, Entrada and Saida are all stored as strings with MaxLength 0, so no
				' time parsing happens in this class.
				colvarHorario.DataType = DbType.String
				colvarHorario.MaxLength = 0
				colvarHorario.AutoIncrement = False
				colvarHorario.IsNullable = True
				colvarHorario.IsPrimaryKey = False
				colvarHorario.IsForeignKey = False
				colvarHorario.IsReadOnly = False
				schema.Columns.Add(colvarHorario)

				Dim colvarEntrada As New TableSchema.TableColumn(schema)
				colvarEntrada.ColumnName = "Entrada"
				colvarEntrada.DataType = DbType.String
				colvarEntrada.MaxLength = 0
				colvarEntrada.AutoIncrement = False
				colvarEntrada.IsNullable = True
				colvarEntrada.IsPrimaryKey = False
				colvarEntrada.IsForeignKey = False
				colvarEntrada.IsReadOnly = False
				schema.Columns.Add(colvarEntrada)

				Dim colvarSaida As New TableSchema.TableColumn(schema)
				colvarSaida.ColumnName = "Saida"
				colvarSaida.DataType = DbType.String
				colvarSaida.MaxLength = 0
				colvarSaida.AutoIncrement = False
				colvarSaida.IsNullable = True
				colvarSaida.IsPrimaryKey = False
				colvarSaida.IsForeignKey = False
				colvarSaida.IsReadOnly = False
				schema.Columns.Add(colvarSaida)

				Dim colvarPk_LogCtrAcessoSIGETratado As New TableSchema.TableColumn(schema)
				colvarPk_LogCtrAcessoSIGETratado.ColumnName = "PK_LogCtrAcessoSIGETratado"
				colvarPk_LogCtrAcessoSIGETratado.DataType = DbType.Int32
				colvarPk_LogCtrAcessoSIGETratado.MaxLength = 0
				' The only auto-increment, non-nullable primary key, and the column the keyID
				' constructor matches.
				colvarPk_LogCtrAcessoSIGETratado.AutoIncrement = True
				colvarPk_LogCtrAcessoSIGETratado.IsNullable = False
				colvarPk_LogCtrAcessoSIGETratado.IsPrimaryKey = True
				colvarPk_LogCtrAcessoSIGETratado.IsForeignKey = False
				colvarPk_LogCtrAcessoSIGETratado.IsReadOnly = False
				schema.Columns.Add(colvarPk_LogCtrAcessoSIGETratado)

				BaseSchema = schema
				' Registered under the SubSonicProviderVencimentos provider name that DB.Provider
				' also uses.
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("D_LogCtrAcessoSIGETratado", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a new Query over D_LogCtrAcessoSIGETratado.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A NULL Dia is returned as 1 January 1900, so that date is ambiguous here; DiaHasValue
		''' reports whether a value is actually stored.
		''' </summary>
		<XmlAttribute("Dia")> _
		Public Property Dia() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Dia, value)
			End Set
		End Property

		''' <summary>
		''' Kept out of XML by XmlIgnore. Assigning False stores NULL. Assigning True writes
		''' 1900-01-01 only if Dia is NULL, so an already set day is preserved.
		''' </summary>
		<XmlIgnore()> _
		Public Property DiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia)
				If Not value Then
					SetColumnValue(Columns.Dia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Dia, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, so 0 cannot be told apart from a missing value without
		''' Fk_PessoalHasValue.
		''' </summary>
		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Pessoal, value)
			End Set
		End Property

		''' <summary>
		''' Assigning False clears FK_Pessoal to NULL. Assigning True stores 0 only when it is NULL;
		''' for example, a stored value stays as it is after True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Horario")> _
		Public Property Horario() As String
			Get
				Return GetColumnValue(Of String)(Columns.Horario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Horario, value)
			End Set
		End Property

		<XmlAttribute("Entrada")> _
		Public Property Entrada() As String
			Get
				Return GetColumnValue(Of String)(Columns.Entrada)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Entrada, value)
			End Set
		End Property

		<XmlAttribute("Saida")> _
		Public Property Saida() As String
			Get
				Return GetColumnValue(Of String)(Columns.Saida)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Saida, value)
			End Set
		End Property

		''' <summary>
		''' Read without NULL handling; this relies on the key column being declared not nullable.
		''' </summary>
		<XmlAttribute("Pk_LogCtrAcessoSIGETratado")> _
		Public Property Pk_LogCtrAcessoSIGETratado() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LogCtrAcessoSIGETratado)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LogCtrAcessoSIGETratado, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property DiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property HorarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property EntradaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property SaidaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_LogCtrAcessoSIGETratadoColumn() As TableSchema.TableColumn
			Get
				' Index 5 holds only while the key is the sixth and last column added in
				' GetTableSchema.
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These are the name strings used by every property accessor. FK_Pessoal and
		''' PK_LogCtrAcessoSIGETratado keep the database spelling, while the matching properties use
		''' Fk_ and Pk_.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Dia As String = "Dia"
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared Horario As String = "Horario"
			Public Shared Entrada As String = "Entrada"
			Public Shared Saida As String = "Saida"
			Public Shared Pk_LogCtrAcessoSIGETratado As String = "PK_LogCtrAcessoSIGETratado"
		End Structure
#End Region
	End Class
End Namespace
