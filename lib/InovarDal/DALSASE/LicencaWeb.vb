Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_LicencaWeb table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LicencaWeb
		Inherits ActiveRecord(Of LicencaWeb)

#Region ".ctors and Default Settings"
		''' <summary>
		''' New, unsaved licence record: schema first, then defaults, then MarkNew.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False no defaults are applied at all; when True,
		''' ForceDefaults runs instead of SetDefaults.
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
		''' Fetches the row for keyID after defaults are set, so loaded values replace the defaults.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Selects the row by columnName and columnValue; use names from the Columns structure to
		''' stay in step with the schema.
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
		''' <summary>
		''' Returns BaseSchema, building it first if it is still Nothing.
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
		''' Builds D_LicencaWeb once with four columns; their Add order gives the typed column
		''' indexes PK_LicencaWeb 0, FK_Escola 1, Licenca 2, Versao 3.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_LicencaWeb", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_LicencaWeb As New TableSchema.TableColumn(schema)
				colvarPk_LicencaWeb.ColumnName = "PK_LicencaWeb"
				colvarPk_LicencaWeb.DataType = DbType.Int32
				colvarPk_LicencaWeb.MaxLength = 0
				colvarPk_LicencaWeb.AutoIncrement = True
				colvarPk_LicencaWeb.IsNullable = False
				colvarPk_LicencaWeb.IsPrimaryKey = True
				colvarPk_LicencaWeb.IsForeignKey = False
				colvarPk_LicencaWeb.IsReadOnly = False
				schema.Columns.Add(colvarPk_LicencaWeb)

				' FK_Escola is a nullable Int32 but is not flagged as a foreign key, so the schema
				' records no referenced table for it.
				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = False
				colvarFk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarLicenca As New TableSchema.TableColumn(schema)
				colvarLicenca.ColumnName = "Licenca"
				colvarLicenca.DataType = DbType.String
				colvarLicenca.MaxLength = 0
				colvarLicenca.AutoIncrement = False
				colvarLicenca.IsNullable = True
				colvarLicenca.IsPrimaryKey = False
				colvarLicenca.IsForeignKey = False
				colvarLicenca.IsReadOnly = False
				schema.Columns.Add(colvarLicenca)

				Dim colvarVersao As New TableSchema.TableColumn(schema)
				colvarVersao.ColumnName = "Versao"
				colvarVersao.DataType = DbType.String
				colvarVersao.MaxLength = 0
				colvarVersao.AutoIncrement = False
				colvarVersao.IsNullable = True
				colvarVersao.IsPrimaryKey = False
				colvarVersao.IsForeignKey = False
				colvarVersao.IsReadOnly = False
				schema.Columns.Add(colvarVersao)

				' Published to BaseSchema and the SubSonicProviderSase provider only when the
				' guard above found no schema.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("D_LicencaWeb", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_LicencaWeb")> _
		Public Property Pk_LicencaWeb() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LicencaWeb)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LicencaWeb, value)
			End Set
		End Property

		''' <summary>
		''' The integer view hides nulls; pair it with Fk_EscolaHasValue to tell an empty column
		''' from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' Null is mapped to 0, so a row with no FK_Escola reads as 0 here.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Always stores a non-null integer; clearing the column to null goes through
				' Fk_EscolaHasValue instead.
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		''' <summary>
		''' Kept out of XML because it only reflects whether FK_Escola is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null; True writes 0 only when the column is null and otherwise
				' keeps the value. Example: stored 7 with True stays 7; null with True becomes 0,
				' and the flag then reads True.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Licenca")> _
		Public Property Licenca() As String
			Get
				Return GetColumnValue(Of String)(Columns.Licenca)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Licenca, value)
			End Set
		End Property

		<XmlAttribute("Versao")> _
		Public Property Versao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Versao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Versao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_LicencaWebColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 matches FK_Escola only while it stays the second column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property LicencaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property VersaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name keys for the accessors; x satisfies the language rule that a structure needs
		''' an instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_LicencaWeb As String = "PK_LicencaWeb"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Licenca As String = "Licenca"
			Public Shared Versao As String = "Versao"
		End Structure
#End Region
	End Class
End Namespace
