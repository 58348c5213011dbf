Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the DocumentosTurma table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DocumentosTurma
		Inherits ActiveRecord(Of DocumentosTurma)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Schema first, then SetDefaults, then MarkNew. This order gives defaults a schema to work
		''' against and makes a later save insert a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False leaves the record without SetDefaults or ForceDefaults. Passing True
		''' applies ForceDefaults. Either way the record is marked new.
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
		''' Loads the row whose identity key PK_DocumentosTurma equals keyID. Schema and defaults
		''' are set up before the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a named column. Use a Columns string such as Columns.Fk_Turma so the name
		''' matches one registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point used by all constructors and by Schema. Repeated calls do nothing
		''' once IsSchemaInitialized is true.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the definition on first use if BaseSchema is still Nothing, so shared callers
		''' never receive an unbuilt schema from this getter.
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
		''' Defines the ten columns once, in the order the Typed Columns indexes 0 to 9 expect. The
		''' table is then stored in BaseSchema and registered with "SubSonicProviderImagens" under
		''' "DocumentosTurma", the same name given to the Table constructor.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("DocumentosTurma", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The only non-nullable column. It is an auto-increment primary key filled in by
				' the database on insert.
				Dim colvarPk_DocumentosTurma As New TableSchema.TableColumn(schema)
				colvarPk_DocumentosTurma.ColumnName = "PK_DocumentosTurma"
				colvarPk_DocumentosTurma.DataType = DbType.Int32
				colvarPk_DocumentosTurma.MaxLength = 0
				colvarPk_DocumentosTurma.AutoIncrement = True
				colvarPk_DocumentosTurma.IsNullable = False
				colvarPk_DocumentosTurma.IsPrimaryKey = True
				colvarPk_DocumentosTurma.IsForeignKey = False
				colvarPk_DocumentosTurma.IsReadOnly = False
				schema.Columns.Add(colvarPk_DocumentosTurma)

				' A nullable integer, surfaced by the AplicacaoOrigem and AplicacaoOrigemHasValue
				' pair.
				Dim colvarAplicacaoOrigem As New TableSchema.TableColumn(schema)
				colvarAplicacaoOrigem.ColumnName = "AplicacaoOrigem"
				colvarAplicacaoOrigem.DataType = DbType.Int32
				colvarAplicacaoOrigem.MaxLength = 0
				colvarAplicacaoOrigem.AutoIncrement = False
				colvarAplicacaoOrigem.IsNullable = True
				colvarAplicacaoOrigem.IsPrimaryKey = False
				colvarAplicacaoOrigem.IsForeignKey = False
				colvarAplicacaoOrigem.IsReadOnly = False
				schema.Columns.Add(colvarAplicacaoOrigem)

				Dim colvarAssunto As New TableSchema.TableColumn(schema)
				colvarAssunto.ColumnName = "Assunto"
				colvarAssunto.DataType = DbType.String
				colvarAssunto.MaxLength = 0
				colvarAssunto.AutoIncrement = False
				colvarAssunto.IsNullable = True
				colvarAssunto.IsPrimaryKey = False
				colvarAssunto.IsForeignKey = False
				colvarAssunto.IsReadOnly = False
				schema.Columns.Add(colvarAssunto)

				' Nullable DateTime. The property maps NULL to 1 January 1900, not to
				' DateTime.MinValue.
				Dim colvarDataDocumento As New TableSchema.TableColumn(schema)
				colvarDataDocumento.ColumnName = "DataDocumento"
				colvarDataDocumento.DataType = DbType.DateTime
				colvarDataDocumento.MaxLength = 0
				colvarDataDocumento.AutoIncrement = False
				colvarDataDocumento.IsNullable = True
				colvarDataDocumento.IsPrimaryKey = False
				colvarDataDocumento.IsForeignKey = False
				colvarDataDocumento.IsReadOnly = False
				schema.Columns.Add(colvarDataDocumento)

				Dim colvarDocumento As New TableSchema.TableColumn(schema)
				colvarDocumento.ColumnName = "Documento"
				colvarDocumento.DataType = DbType.Binary
				colvarDocumento.MaxLength = 0
				colvarDocumento.AutoIncrement = False
				colvarDocumento.IsNullable = True
				colvarDocumento.IsPrimaryKey = False
				colvarDocumento.IsForeignKey = False
				colvarDocumento.IsReadOnly = False
				schema.Columns.Add(colvarDocumento)

				Dim colvarEntidade As New TableSchema.TableColumn(schema)
				colvarEntidade.ColumnName = "Entidade"
				colvarEntidade.DataType = DbType.String
				colvarEntidade.MaxLength = 0
				colvarEntidade.AutoIncrement = False
				colvarEntidade.IsNullable = True
				colvarEntidade.IsPrimaryKey = False
				colvarEntidade.IsForeignKey = False
				colvarEntidade.IsReadOnly = False
				schema.Columns.Add(colvarEntidade)

				' Nullable reference to I_Turma. A document can be stored without a class link.
				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = True
				colvarFk_Turma.IsReadOnly = False
				colvarFk_Turma.ForeignKeyTableName = "I_Turma"
				schema.Columns.Add(colvarFk_Turma)

				Dim colvarNomeFicheiro As New TableSchema.TableColumn(schema)
				colvarNomeFicheiro.ColumnName = "NomeFicheiro"
				colvarNomeFicheiro.DataType = DbType.String
				colvarNomeFicheiro.MaxLength = 0
				colvarNomeFicheiro.AutoIncrement = False
				colvarNomeFicheiro.IsNullable = True
				colvarNomeFicheiro.IsPrimaryKey = False
				colvarNomeFicheiro.IsForeignKey = False
				colvarNomeFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarNomeFicheiro)

				' Nullable Boolean, so the column has three states: true, false and NULL. The
				' Publicar property collapses NULL into False.
				Dim colvarPublicar As New TableSchema.TableColumn(schema)
				colvarPublicar.ColumnName = "Publicar"
				colvarPublicar.DataType = DbType.Boolean
				colvarPublicar.MaxLength = 0
				colvarPublicar.AutoIncrement = False
				colvarPublicar.IsNullable = True
				colvarPublicar.IsPrimaryKey = False
				colvarPublicar.IsForeignKey = False
				colvarPublicar.IsReadOnly = False
				schema.Columns.Add(colvarPublicar)

				' Another nullable DateTime. It follows the same 1 January 1900 fallback as
				' DataDocumento.
				Dim colvarPublicarAte As New TableSchema.TableColumn(schema)
				colvarPublicarAte.ColumnName = "PublicarAte"
				colvarPublicarAte.DataType = DbType.DateTime
				colvarPublicarAte.MaxLength = 0
				colvarPublicarAte.AutoIncrement = False
				colvarPublicarAte.IsNullable = True
				colvarPublicarAte.IsPrimaryKey = False
				colvarPublicarAte.IsForeignKey = False
				colvarPublicarAte.IsReadOnly = False
				schema.Columns.Add(colvarPublicarAte)

				' Assigned only after all ten columns are in the collection, so index 9 exists in
				' BaseSchema.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("DocumentosTurma", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema, so the table definition is built if needed before the query is
		''' created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read directly as Integer, consistent with the key column being non-nullable.
		''' </summary>
		<XmlAttribute("Pk_DocumentosTurma")> _
		Public Property Pk_DocumentosTurma() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_DocumentosTurma)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DocumentosTurma, value)
			End Set
		End Property

		''' <summary>
		''' Returns 0 when the column is NULL, so a stored 0 and a missing value read the same.
		''' AplicacaoOrigemHasValue separates them.
		''' </summary>
		<XmlAttribute("AplicacaoOrigem")> _
		Public Property AplicacaoOrigem() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AplicacaoOrigem, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes NULL. Setting True replaces NULL with 0 and keeps any existing
		''' value, for example 3 stays 3.
		''' </summary>
		<XmlIgnore()> _
		Public Property AplicacaoOrigemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem)
				If Not value Then
					SetColumnValue(Columns.AplicacaoOrigem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AplicacaoOrigem, 0)
				End If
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
		''' A NULL DataDocumento reads as 1 January 1900. A row that really stores that date is
		''' therefore indistinguishable from an empty one without DataDocumentoHasValue.
		''' </summary>
		<XmlAttribute("DataDocumento")> _
		Public Property DataDocumento() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDocumento)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataDocumento, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column writes 1 January 1900, the same value the getter returns
		''' for NULL. Setting False clears it, and an existing date is never overwritten.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataDocumentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDocumento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDocumento)
				If Not value Then
					SetColumnValue(Columns.DataDocumento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataDocumento, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Documento")> _
		Public Property Documento() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.Documento)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.Documento, value)
			End Set
		End Property

		<XmlAttribute("Entidade")> _
		Public Property Entidade() As String
			Get
				Return GetColumnValue(Of String)(Columns.Entidade)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Entidade, value)
			End Set
		End Property

		''' <summary>
		''' NULL FK_Turma is reported as 0. Check Fk_TurmaHasValue before treating 0 as a key into
		''' I_Turma.
		''' </summary>
		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Turma, value)
			End Set
		End Property

		''' <summary>
		''' False stores NULL. True stores 0 only when the column was NULL and otherwise keeps the
		''' current key.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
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

		''' <summary>
		''' A NULL Publicar reads as False, so unset and explicitly false look alike here.
		''' PublicarHasValue keeps the distinction.
		''' </summary>
		<XmlAttribute("Publicar")> _
		Public Property Publicar() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Publicar)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Publicar, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on NULL writes False, not True. Setting False writes NULL. A stored True or
		''' False survives a True assignment unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property PublicarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Publicar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Publicar)
				If Not value Then
					SetColumnValue(Columns.Publicar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Publicar, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL PublicarAte returns 1 January 1900, the same fallback as DataDocumento. Callers
		''' comparing dates should check PublicarAteHasValue first.
		''' </summary>
		<XmlAttribute("PublicarAte")> _
		Public Property PublicarAte() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.PublicarAte)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.PublicarAte, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears to NULL. Setting True fills a NULL with 1 January 1900 and leaves
		''' an existing date alone.
		''' </summary>
		<XmlIgnore()> _
		Public Property PublicarAteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.PublicarAte) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.PublicarAte)
				If Not value Then
					SetColumnValue(Columns.PublicarAte, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PublicarAte, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column is found by position in Schema.Columns. Index 0 holds only while
		''' PK_DocumentosTurma stays the first Add in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_DocumentosTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AplicacaoOrigemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AssuntoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DataDocumentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DocumentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property EntidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property PublicarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9 is the tenth and last Add, PublicarAte. Adding or moving a column in
		''' GetTableSchema shifts this and the other indexes.
		''' </summary>
		Public Shared ReadOnly Property PublicarAteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x exists because a VB Structure must have an instance member. The ten shared strings
		''' must equal the ColumnName values, since every property reads and writes its column
		''' through these names.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_DocumentosTurma As String = "PK_DocumentosTurma"
			Public Shared AplicacaoOrigem As String = "AplicacaoOrigem"
			Public Shared Assunto As String = "Assunto"
			Public Shared DataDocumento As String = "DataDocumento"
			Public Shared Documento As String = "Documento"
			Public Shared Entidade As String = "Entidade"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared NomeFicheiro As String = "NomeFicheiro"
			Public Shared Publicar As String = "Publicar"
			Public Shared PublicarAte As String = "PublicarAte"
		End Structure
#End Region
	End Class
End Namespace
