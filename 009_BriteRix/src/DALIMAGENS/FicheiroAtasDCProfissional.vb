Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the FicheiroAtasDCProfissional table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FicheiroAtasDCProfissional
		Inherits ActiveRecord(Of FicheiroAtasDCProfissional)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Makes sure the schema exists, applies SetDefaults, then marks the instance new so a save
		''' inserts it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False leaves every column unset, with no defaults. Passing True uses
		''' ForceDefaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Default step shared by the parameterless, key and column constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_FicheiroAtasDCProfissional equals keyID. Loaded values replace
		''' the defaults.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a named column. For example, Columns.Fk_ActaDireccaoCurso with 3 finds the row
		''' with FK_ActaDireccaoCurso equal to 3.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. The IsSchemaInitialized guard keeps it to a single
		''' build.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily, so static members work before any instance exists.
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
		''' Defines five columns once. Unlike the dossier tables, NomeFicheiro is added before
		''' Assunto and FicheiroAnexo, so here index 2 is NomeFicheiro and index 4 is FicheiroAnexo.
		''' The typed column properties follow this order.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("FicheiroAtasDCProfissional", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Auto-increment, non-null primary key whose value is assigned by the database on
				' insert.
				Dim colvarPk_FicheiroAtasDCProfissional As New TableSchema.TableColumn(schema)
				colvarPk_FicheiroAtasDCProfissional.ColumnName = "PK_FicheiroAtasDCProfissional"
				colvarPk_FicheiroAtasDCProfissional.DataType = DbType.Int32
				colvarPk_FicheiroAtasDCProfissional.MaxLength = 0
				colvarPk_FicheiroAtasDCProfissional.AutoIncrement = True
				colvarPk_FicheiroAtasDCProfissional.IsNullable = False
				colvarPk_FicheiroAtasDCProfissional.IsPrimaryKey = True
				colvarPk_FicheiroAtasDCProfissional.IsForeignKey = False
				colvarPk_FicheiroAtasDCProfissional.IsReadOnly = False
				schema.Columns.Add(colvarPk_FicheiroAtasDCProfissional)

				' Nullable integer. The property maps null to 0, and Fk_ActaDireccaoCursoHasValue
				' reports real presence.
				Dim colvarFk_ActaDireccaoCurso As New TableSchema.TableColumn(schema)
				colvarFk_ActaDireccaoCurso.ColumnName = "FK_ActaDireccaoCurso"
				colvarFk_ActaDireccaoCurso.DataType = DbType.Int32
				colvarFk_ActaDireccaoCurso.MaxLength = 0
				colvarFk_ActaDireccaoCurso.AutoIncrement = False
				colvarFk_ActaDireccaoCurso.IsNullable = True
				colvarFk_ActaDireccaoCurso.IsPrimaryKey = False
				colvarFk_ActaDireccaoCurso.IsForeignKey = False
				colvarFk_ActaDireccaoCurso.IsReadOnly = False
				schema.Columns.Add(colvarFk_ActaDireccaoCurso)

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

				' Binary content column added last, so FicheiroAnexoColumn reads index 4.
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

				' Published to BaseSchema and registered with the "SubSonicProviderImagens"
				' provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("FicheiroAtasDCProfissional", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a fresh Query over this table after Schema has made sure the columns exist.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' XmlAttribute sets the attribute name each property uses under XmlSerializer.
		''' </summary>
		<XmlAttribute("Pk_FicheiroAtasDCProfissional")> _
		Public Property Pk_FicheiroAtasDCProfissional() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FicheiroAtasDCProfissional)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FicheiroAtasDCProfissional, value)
			End Set
		End Property

		''' <summary>
		''' A null column reads as 0. Use Fk_ActaDireccaoCursoHasValue to tell a stored 0 from null.
		''' </summary>
		<XmlAttribute("Fk_ActaDireccaoCurso")> _
		Public Property Fk_ActaDireccaoCurso() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ActaDireccaoCurso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ActaDireccaoCurso, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized. False writes null. True writes 0 only when the column is null, leaving,
		''' say, 15 unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ActaDireccaoCursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ActaDireccaoCurso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ActaDireccaoCurso)
				If Not value Then
					SetColumnValue(Columns.Fk_ActaDireccaoCurso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ActaDireccaoCurso, 0)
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

		''' <summary>
		''' As a Byte() XML attribute, the content is written by XmlSerializer as base64 text.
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
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_FicheiroAtasDCProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ActaDireccaoCursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 is NomeFicheiro here, because of the Add order in GetTableSchema. It is not
		''' Assunto as in the dossier tables.
		''' </summary>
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
		''' Names passed to GetColumnValue and SetColumnValue. Each must equal a ColumnName in
		''' GetTableSchema; for example, Fk_ActaDireccaoCurso is "FK_ActaDireccaoCurso".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' The required instance member that lets this Visual Basic structure hold only Shared
			''' names.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_FicheiroAtasDCProfissional As String = "PK_FicheiroAtasDCProfissional"
			Public Shared Fk_ActaDireccaoCurso As String = "FK_ActaDireccaoCurso"
			Public Shared NomeFicheiro As String = "NomeFicheiro"
			Public Shared Assunto As String = "Assunto"
			Public Shared FicheiroAnexo As String = "FicheiroAnexo"
		End Structure
#End Region
	End Class
End Namespace
