Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MatriculaAlunoPAFJuri table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatriculaAlunoPAFJuri
		Inherits ActiveRecord(Of MatriculaAlunoPAFJuri)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved row: the schema is ensured, then SetDefaults runs, then MarkNew makes
		''' saving insert a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults; ForceDefaults is applied only when useDatabaseDefaults is True, and
		''' the row is still marked new.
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
		''' Loads the row with this PK_MatriculaAlunoPAFJuri value, without marking it new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column name from Columns, such as Columns.Fk_MatriculaAlunoPAF, matched
		''' against columnValue.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point that builds the table definition once for all instances.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily builds the schema while BaseSchema is Nothing, so static members work on their
		''' own.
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
		''' Describes M_MatriculaAlunoPAFJuri in dbo for SubSonicProviderEnsinoBasico, then stores
		''' and registers it under the table name. It does nothing once the base class reports the
		''' schema initialized.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_MatriculaAlunoPAFJuri", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Add order sets the positions read by the typed column accessors. The key is 0,
				' FK_MatriculaAlunoPAF 1, NomeJuri 2 and Nota 3.
				Dim colvarPk_MatriculaAlunoPAFJuri As New TableSchema.TableColumn(schema)
				colvarPk_MatriculaAlunoPAFJuri.ColumnName = "PK_MatriculaAlunoPAFJuri"
				colvarPk_MatriculaAlunoPAFJuri.DataType = DbType.Int32
				colvarPk_MatriculaAlunoPAFJuri.MaxLength = 0
				colvarPk_MatriculaAlunoPAFJuri.AutoIncrement = True
				colvarPk_MatriculaAlunoPAFJuri.IsNullable = False
				colvarPk_MatriculaAlunoPAFJuri.IsPrimaryKey = True
				colvarPk_MatriculaAlunoPAFJuri.IsForeignKey = False
				colvarPk_MatriculaAlunoPAFJuri.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatriculaAlunoPAFJuri)

				Dim colvarFk_MatriculaAlunoPAF As New TableSchema.TableColumn(schema)
				colvarFk_MatriculaAlunoPAF.ColumnName = "FK_MatriculaAlunoPAF"
				colvarFk_MatriculaAlunoPAF.DataType = DbType.Int32
				colvarFk_MatriculaAlunoPAF.MaxLength = 0
				colvarFk_MatriculaAlunoPAF.AutoIncrement = False
				colvarFk_MatriculaAlunoPAF.IsNullable = True
				colvarFk_MatriculaAlunoPAF.IsPrimaryKey = False
				colvarFk_MatriculaAlunoPAF.IsForeignKey = False
				colvarFk_MatriculaAlunoPAF.IsReadOnly = False
				schema.Columns.Add(colvarFk_MatriculaAlunoPAF)

				Dim colvarNomeJuri As New TableSchema.TableColumn(schema)
				colvarNomeJuri.ColumnName = "NomeJuri"
				colvarNomeJuri.DataType = DbType.String
				colvarNomeJuri.MaxLength = 0
				colvarNomeJuri.AutoIncrement = False
				colvarNomeJuri.IsNullable = True
				colvarNomeJuri.IsPrimaryKey = False
				colvarNomeJuri.IsForeignKey = False
				colvarNomeJuri.IsReadOnly = False
				schema.Columns.Add(colvarNomeJuri)

				Dim colvarNota As New TableSchema.TableColumn(schema)
				' Nota is declared as a String column, not a number, so its property passes text
				' through unchanged.
				colvarNota.ColumnName = "Nota"
				colvarNota.DataType = DbType.String
				colvarNota.MaxLength = 0
				colvarNota.AutoIncrement = False
				colvarNota.IsNullable = True
				colvarNota.IsPrimaryKey = False
				colvarNota.IsForeignKey = False
				colvarNota.IsReadOnly = False
				schema.Columns.Add(colvarNota)

				' Set only after every column is in place.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_MatriculaAlunoPAFJuri", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema so the query always receives a built definition.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MatriculaAlunoPAFJuri")> _
		Public Property Pk_MatriculaAlunoPAFJuri() As Integer
			Get
				' Non-nullable key, read directly as Integer.
				Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaAlunoPAFJuri)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaAlunoPAFJuri, value)
			End Set
		End Property

		<XmlAttribute("Fk_MatriculaAlunoPAF")> _
		Public Property Fk_MatriculaAlunoPAF() As Integer
			Get
				' NULL maps to 0; Fk_MatriculaAlunoPAFHasValue distinguishes that from a stored 0.
				' XML output also shows 0 for NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoPAF)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatriculaAlunoPAF, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatriculaAlunoPAFHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoPAF) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 0 only over a NULL, so an existing value such as
				' 4 remains 4.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoPAF)
				If Not value Then
					SetColumnValue(Columns.Fk_MatriculaAlunoPAF, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatriculaAlunoPAF, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NomeJuri")> _
		Public Property NomeJuri() As String
			Get
				' String column passed through as stored; no HasValue helper, since a String can
				' hold Nothing.
				Return GetColumnValue(Of String)(Columns.NomeJuri)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeJuri, value)
			End Set
		End Property

		<XmlAttribute("Nota")> _
		Public Property Nota() As String
			Get
				' Nota is a String here, so no numeric conversion or NULL mapping is applied.
				Return GetColumnValue(Of String)(Columns.Nota)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the key, the first column added.
		''' </summary>
		Public Shared ReadOnly Property Pk_MatriculaAlunoPAFJuriColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaAlunoPAFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property NomeJuriColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is Nota, the last of the four columns.
		''' </summary>
		Public Shared ReadOnly Property NotaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name constants shared by the properties and the columnName constructor. The x
		''' member satisfies the rule that a Visual Basic Structure declares at least one instance
		''' member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_MatriculaAlunoPAFJuri As String = "PK_MatriculaAlunoPAFJuri"
			Public Shared Fk_MatriculaAlunoPAF As String = "FK_MatriculaAlunoPAF"
			Public Shared NomeJuri As String = "NomeJuri"
			Public Shared Nota As String = "Nota"
		End Structure
#End Region
	End Class
End Namespace
