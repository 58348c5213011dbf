Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the AnexosNotificacoesProfessores table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AnexosNotificacoesProfessore
		Inherits ActiveRecord(Of AnexosNotificacoesProfessore)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Makes sure the shared schema exists, applies the column defaults through SetDefaults,
		''' and then marks the record new, so a later save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. When useDatabaseDefaults is True it calls ForceDefaults instead, and
		''' when it is False no defaults are applied at all. In both cases the record ends up marked
		''' new.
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
		''' Builds the schema first, because LoadByKey relies on it to find the primary-key column.
		''' Unlike the two constructors above, this one does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row where columnName equals columnValue instead of matching on the key.
		''' columnName should be one of the strings in the Columns structure below.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before anything else, so column metadata is in place before
		''' defaults or loading read it.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use, so shared members such as CreateQuery and the typed
		''' column properties work before any instance exists.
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
		''' Runs only while IsSchemaInitialized is false. It describes the table, stores the result
		''' in BaseSchema and registers it with the SubSonicProviderImagens provider. The order of
		''' the Columns.Add calls fixes the indexes that the typed column properties read.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("AnexosNotificacoesProfessores", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_AnexosNotificacoesProfessores As New TableSchema.TableColumn(schema)
				colvarPk_AnexosNotificacoesProfessores.ColumnName = "PK_AnexosNotificacoesProfessores"
				colvarPk_AnexosNotificacoesProfessores.DataType = DbType.Int32
				colvarPk_AnexosNotificacoesProfessores.MaxLength = 0
				' The key is auto-increment and not nullable, so a new record leaves it for the
				' database to assign on insert.
				colvarPk_AnexosNotificacoesProfessores.AutoIncrement = True
				colvarPk_AnexosNotificacoesProfessores.IsNullable = False
				colvarPk_AnexosNotificacoesProfessores.IsPrimaryKey = True
				colvarPk_AnexosNotificacoesProfessores.IsForeignKey = False
				colvarPk_AnexosNotificacoesProfessores.IsReadOnly = False
				schema.Columns.Add(colvarPk_AnexosNotificacoesProfessores)

				Dim colvarFk_NotificacaoProfessor As New TableSchema.TableColumn(schema)
				colvarFk_NotificacaoProfessor.ColumnName = "FK_NotificacaoProfessor"
				colvarFk_NotificacaoProfessor.DataType = DbType.Int32
				colvarFk_NotificacaoProfessor.MaxLength = 0
				colvarFk_NotificacaoProfessor.AutoIncrement = False
				' Nullable in the schema. The property below turns that into an Integer plus a
				' separate HasValue flag.
				colvarFk_NotificacaoProfessor.IsNullable = True
				colvarFk_NotificacaoProfessor.IsPrimaryKey = False
				colvarFk_NotificacaoProfessor.IsForeignKey = False
				colvarFk_NotificacaoProfessor.IsReadOnly = False
				schema.Columns.Add(colvarFk_NotificacaoProfessor)

				Dim colvarFicheiroAnexo As New TableSchema.TableColumn(schema)
				colvarFicheiroAnexo.ColumnName = "FicheiroAnexo"
				colvarFicheiroAnexo.DataType = DbType.Binary
				colvarFicheiroAnexo.MaxLength = 0
				colvarFicheiroAnexo.AutoIncrement = False
				colvarFicheiroAnexo.IsNullable = True
				colvarFicheiroAnexo.IsPrimaryKey = False
				colvarFicheiroAnexo.IsForeignKey = False
				colvarFicheiroAnexo.IsReadOnly = False
				schema.Columns.Add(colvarFicheiroAnexo)

				Dim colvarNomeAnexo As New TableSchema.TableColumn(schema)
				colvarNomeAnexo.ColumnName = "NomeAnexo"
				colvarNomeAnexo.DataType = DbType.String
				colvarNomeAnexo.MaxLength = 255
				colvarNomeAnexo.AutoIncrement = False
				colvarNomeAnexo.IsNullable = True
				colvarNomeAnexo.IsPrimaryKey = False
				colvarNomeAnexo.IsForeignKey = False
				colvarNomeAnexo.IsReadOnly = False
				schema.Columns.Add(colvarNomeAnexo)

				BaseSchema = schema
				' Registers the table with the provider under its table name, the same provider
				' that DB.Provider returns.
				DataService.Providers("SubSonicProviderImagens").AddSchema("AnexosNotificacoesProfessores", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema, so calling this first still builds the table description.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_AnexosNotificacoesProfessores")> _
		Public Property Pk_AnexosNotificacoesProfessores() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_AnexosNotificacoesProfessores)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AnexosNotificacoesProfessores, value)
			End Set
		End Property

		<XmlAttribute("Fk_NotificacaoProfessor")> _
		Public Property Fk_NotificacaoProfessor() As Integer
			Get
				' A null column reads as 0, so 0 alone cannot tell a missing link from a stored 0.
				' Use Fk_NotificacaoProfessorHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NotificacaoProfessor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_NotificacaoProfessor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_NotificacaoProfessorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NotificacaoProfessor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes Nothing. Setting True writes 0 only when the column is null
				' and leaves an existing value alone; for example, a stored 7 stays 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NotificacaoProfessor)
				If Not value Then
					SetColumnValue(Columns.Fk_NotificacaoProfessor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NotificacaoProfessor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Byte() and String are reference types, so the binary and text columns have no HasValue
		''' companion.
		''' </summary>
		<XmlAttribute("FicheiroAnexo")> _
		Public Property FicheiroAnexo() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.FicheiroAnexo)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.FicheiroAnexo, value)
			End Set
		End Property

		<XmlAttribute("NomeAnexo")> _
		Public Property NomeAnexo() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeAnexo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeAnexo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first Columns.Add in GetTableSchema. Reordering those calls changes
		''' which column each of these properties returns.
		''' </summary>
		Public Shared ReadOnly Property Pk_AnexosNotificacoesProfessoresColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NotificacaoProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property FicheiroAnexoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NomeAnexoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The Columns structure holds the column-name strings that every property passes to
		''' GetColumnValue and SetColumnValue. The field x is there only because a structure needs
		''' an instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_AnexosNotificacoesProfessores As String = "PK_AnexosNotificacoesProfessores"
			Public Shared Fk_NotificacaoProfessor As String = "FK_NotificacaoProfessor"
			Public Shared FicheiroAnexo As String = "FicheiroAnexo"
			Public Shared NomeAnexo As String = "NomeAnexo"
		End Structure
#End Region
	End Class
End Namespace
