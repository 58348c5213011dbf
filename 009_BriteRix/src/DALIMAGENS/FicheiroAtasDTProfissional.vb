Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the FicheiroAtasDTProfissional table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FicheiroAtasDTProfissional
		Inherits ActiveRecord(Of FicheiroAtasDTProfissional)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Maps one row of the dbo.FicheiroAtasDTProfissional table, reached through the
		''' SubSonicProviderImagens provider, onto an ActiveRecord object. The row has an
		''' auto-increment key, a nullable integer link, two strings of up to 255 characters and a
		''' binary attachment. Every constructor first calls SetSQLProps, which builds the table
		''' schema once per type and registers it with the provider, so loads and column lookups can
		''' rely on it. The Columns names, the columns added in GetTableSchema and the
		''' position-based typed column accessors must stay in step: properties read and write by
		''' those names, and each accessor assumes the order in which the columns were added.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False neither SetDefaults nor ForceDefaults runs, unlike the
		''' parameterless constructor; either way the object ends up marked new rather than loaded.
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
		''' Unlike the first two constructors this one does not call MarkNew; the object's state
		''' comes from LoadByKey after the defaults are set.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Pass a name from Columns, for example Columns.Assunto; the row is matched by that
		''' column's value instead of the key, and MarkNew is again skipped.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Lets static callers such as CreateQuery or the typed column accessors trigger
				' the schema build before any instance exists.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The whole build is skipped once IsSchemaInitialized reports True, so repeated
			' constructor calls do not rebuild or re-register the table.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("FicheiroAtasDTProfissional", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in the order 0 to 4 that the typed accessors index by
				' position; inserting or reordering one here shifts every accessor after it.
				Dim colvarPk_FicheiroAtasDTProfissional As New TableSchema.TableColumn(schema)
				colvarPk_FicheiroAtasDTProfissional.ColumnName = "PK_FicheiroAtasDTProfissional"
				colvarPk_FicheiroAtasDTProfissional.DataType = DbType.Int32
				colvarPk_FicheiroAtasDTProfissional.MaxLength = 0
				colvarPk_FicheiroAtasDTProfissional.AutoIncrement = True
				colvarPk_FicheiroAtasDTProfissional.IsNullable = False
				colvarPk_FicheiroAtasDTProfissional.IsPrimaryKey = True
				colvarPk_FicheiroAtasDTProfissional.IsForeignKey = False
				colvarPk_FicheiroAtasDTProfissional.IsReadOnly = False
				schema.Columns.Add(colvarPk_FicheiroAtasDTProfissional)

				' Declared nullable, so the property below reads NULL as 0 and a separate HasValue
				' property exposes the NULL; no foreign-key relation is declared here.
				Dim colvarFk_EquipaPedagogicaActas As New TableSchema.TableColumn(schema)
				colvarFk_EquipaPedagogicaActas.ColumnName = "FK_EquipaPedagogicaActas"
				colvarFk_EquipaPedagogicaActas.DataType = DbType.Int32
				colvarFk_EquipaPedagogicaActas.MaxLength = 0
				colvarFk_EquipaPedagogicaActas.AutoIncrement = False
				colvarFk_EquipaPedagogicaActas.IsNullable = True
				colvarFk_EquipaPedagogicaActas.IsPrimaryKey = False
				colvarFk_EquipaPedagogicaActas.IsForeignKey = False
				colvarFk_EquipaPedagogicaActas.IsReadOnly = False
				schema.Columns.Add(colvarFk_EquipaPedagogicaActas)

				Dim colvarNomeFicheiro As New TableSchema.TableColumn(schema)
				colvarNomeFicheiro.ColumnName = "NomeFicheiro"
				colvarNomeFicheiro.DataType = DbType.String
				colvarNomeFicheiro.MaxLength = 255
				colvarNomeFicheiro.AutoIncrement = False
				colvarNomeFicheiro.IsNullable = True
				colvarNomeFicheiro.IsPrimaryKey = False
				colvarNomeFicheiro.IsForeignKey = False
				colvarNomeFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarNomeFicheiro)

				Dim colvarAssunto As New TableSchema.TableColumn(schema)
				colvarAssunto.ColumnName = "Assunto"
				colvarAssunto.DataType = DbType.String
				colvarAssunto.MaxLength = 255
				colvarAssunto.AutoIncrement = False
				colvarAssunto.IsNullable = True
				colvarAssunto.IsPrimaryKey = False
				colvarAssunto.IsForeignKey = False
				colvarAssunto.IsReadOnly = False
				schema.Columns.Add(colvarAssunto)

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

				' BaseSchema is set before the provider registration, so from here on Schema
				' returns this table without rebuilding it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("FicheiroAtasDTProfissional", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_FicheiroAtasDTProfissional")> _
		Public Property Pk_FicheiroAtasDTProfissional() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FicheiroAtasDTProfissional)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FicheiroAtasDTProfissional, value)
			End Set
		End Property

		<XmlAttribute("Fk_EquipaPedagogicaActas")> _
		Public Property Fk_EquipaPedagogicaActas() As Integer
			Get
				' NULL reads as 0, so a result of 0 cannot tell an unset link from a stored 0;
				' check Fk_EquipaPedagogicaActasHasValue for that.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagogicaActas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' The Integer argument can never be Nothing, so this setter cannot clear the
				' column; only setting Fk_EquipaPedagogicaActasHasValue to False stores NULL.
				SetColumnValue(Columns.Fk_EquipaPedagogicaActas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EquipaPedagogicaActasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagogicaActas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL. True writes 0 only when the column is NULL and leaves an
				' existing value such as 7 untouched. On a NULL column, True gives HasValue True
				' while the value getter still returns 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagogicaActas)
				If Not value Then
					SetColumnValue(Columns.Fk_EquipaPedagogicaActas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EquipaPedagogicaActas, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NomeFicheiro")> _
		Public Property NomeFicheiro() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeFicheiro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeFicheiro, value)
			End Set
		End Property

		<XmlAttribute("Assunto")> _
		Public Property Assunto() As String
			Get
				Return GetColumnValue(Of String)(Columns.Assunto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Assunto, value)
			End Set
		End Property

		<XmlAttribute("FicheiroAnexo")> _
		Public Property FicheiroAnexo() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.FicheiroAnexo)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.FicheiroAnexo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_FicheiroAtasDTProfissionalColumn() As TableSchema.TableColumn
			Get
				' Index 0 follows the order in which GetTableSchema added the columns, not their
				' names.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EquipaPedagogicaActasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AssuntoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property FicheiroAnexoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each shared string is the database column name that the properties pass to
		''' GetColumnValue and SetColumnValue, so it must equal a ColumnName set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance field, and this one
			''' meets that rule; the shared name fields carry the content.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_FicheiroAtasDTProfissional As String = "PK_FicheiroAtasDTProfissional"
			Public Shared Fk_EquipaPedagogicaActas As String = "FK_EquipaPedagogicaActas"
			Public Shared NomeFicheiro As String = "NomeFicheiro"
			Public Shared Assunto As String = "Assunto"
			Public Shared FicheiroAnexo As String = "FicheiroAnexo"
		End Structure
#End Region
	End Class
End Namespace
