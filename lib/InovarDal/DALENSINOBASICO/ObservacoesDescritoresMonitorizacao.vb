Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ObservacoesDescritoresMonitorizacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ObservacoesDescritoresMonitorizacao
		Inherits ActiveRecord(Of ObservacoesDescritoresMonitorizacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is built first so that SetDefaults and MarkNew
		''' have column metadata to work with. The record is then flagged as new, so a later save
		''' inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor never calls SetDefaults. When the argument is True, ForceDefaults
		''' applies the database defaults. When it is False, the columns stay as the base class
		''' leaves them. The record is marked new in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps SetDefaults so the parameterless constructor and both loading constructors share
		''' one defaulting step. It runs before any value is loaded and before the record is marked
		''' new.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key. Defaults are applied first, so any column the load
		''' does not fill keeps its default value. MarkNew is not called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the record whose named column equals the given value. Pass a name from the Columns
		''' structure, for example Columns.Fk_Aluno, so that it matches a column built in
		''' GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before anything else, and Schema calls it lazily. This
		''' ensures the table metadata exists before any column is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access while BaseSchema is still Nothing. Because of this,
		''' shared members such as CreateQuery and the typed column properties work before any
		''' instance has been created.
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
		''' Guarded by IsSchemaInitialized, so the column list is built and registered only while
		''' that flag is false. The order of the Add calls fixes the index of each column: primary
		''' key 0, AnoLectivo 1, the four FK_ columns 2 to 5, and the three text columns 6 to 8.
		''' Inserting or reordering an Add call shifts the indices that the typed column properties
		''' read.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name passed to GetInstance here must be the same string used in the
				' Providers lookup at the end of this method. Otherwise the table is built against
				' one provider and registered with another.
				Dim schema As New TableSchema.Table("M_ObservacoesDescritoresMonitorizacao", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ObservacoesDescritoresMonitorizacao As New TableSchema.TableColumn(schema)
				colvarPk_ObservacoesDescritoresMonitorizacao.ColumnName = "PK_ObservacoesDescritoresMonitorizacao"
				colvarPk_ObservacoesDescritoresMonitorizacao.DataType = DbType.Int32
				colvarPk_ObservacoesDescritoresMonitorizacao.MaxLength = 0
				' The key is auto-increment and not nullable, so the database supplies its value
				' on insert.
				colvarPk_ObservacoesDescritoresMonitorizacao.AutoIncrement = True
				colvarPk_ObservacoesDescritoresMonitorizacao.IsNullable = False
				colvarPk_ObservacoesDescritoresMonitorizacao.IsPrimaryKey = True
				colvarPk_ObservacoesDescritoresMonitorizacao.IsForeignKey = False
				colvarPk_ObservacoesDescritoresMonitorizacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_ObservacoesDescritoresMonitorizacao)

				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				' None of the FK_ columns is flagged as a foreign key in this schema. The metadata
				' treats all four as plain nullable integers.
				colvarFk_Aluno.IsForeignKey = False
				colvarFk_Aluno.IsReadOnly = False
				schema.Columns.Add(colvarFk_Aluno)

				Dim colvarFk_Conteudo As New TableSchema.TableColumn(schema)
				colvarFk_Conteudo.ColumnName = "FK_Conteudo"
				colvarFk_Conteudo.DataType = DbType.Int32
				colvarFk_Conteudo.MaxLength = 0
				colvarFk_Conteudo.AutoIncrement = False
				colvarFk_Conteudo.IsNullable = True
				colvarFk_Conteudo.IsPrimaryKey = False
				colvarFk_Conteudo.IsForeignKey = False
				colvarFk_Conteudo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Conteudo)

				Dim colvarFk_Descritor As New TableSchema.TableColumn(schema)
				colvarFk_Descritor.ColumnName = "FK_Descritor"
				colvarFk_Descritor.DataType = DbType.Int32
				colvarFk_Descritor.MaxLength = 0
				colvarFk_Descritor.AutoIncrement = False
				colvarFk_Descritor.IsNullable = True
				colvarFk_Descritor.IsPrimaryKey = False
				colvarFk_Descritor.IsForeignKey = False
				colvarFk_Descritor.IsReadOnly = False
				schema.Columns.Add(colvarFk_Descritor)

				Dim colvarFk_Dominio As New TableSchema.TableColumn(schema)
				colvarFk_Dominio.ColumnName = "FK_Dominio"
				colvarFk_Dominio.DataType = DbType.Int32
				colvarFk_Dominio.MaxLength = 0
				colvarFk_Dominio.AutoIncrement = False
				colvarFk_Dominio.IsNullable = True
				colvarFk_Dominio.IsPrimaryKey = False
				colvarFk_Dominio.IsForeignKey = False
				colvarFk_Dominio.IsReadOnly = False
				schema.Columns.Add(colvarFk_Dominio)

				Dim colvarTexto As New TableSchema.TableColumn(schema)
				colvarTexto.ColumnName = "Texto"
				colvarTexto.DataType = DbType.String
				colvarTexto.MaxLength = 0
				colvarTexto.AutoIncrement = False
				colvarTexto.IsNullable = True
				colvarTexto.IsPrimaryKey = False
				colvarTexto.IsForeignKey = False
				colvarTexto.IsReadOnly = False
				schema.Columns.Add(colvarTexto)

				Dim colvarTextoConteudo As New TableSchema.TableColumn(schema)
				colvarTextoConteudo.ColumnName = "TextoConteudo"
				colvarTextoConteudo.DataType = DbType.String
				colvarTextoConteudo.MaxLength = 0
				colvarTextoConteudo.AutoIncrement = False
				colvarTextoConteudo.IsNullable = True
				colvarTextoConteudo.IsPrimaryKey = False
				colvarTextoConteudo.IsForeignKey = False
				colvarTextoConteudo.IsReadOnly = False
				schema.Columns.Add(colvarTextoConteudo)

				Dim colvarTextoDescritor As New TableSchema.TableColumn(schema)
				colvarTextoDescritor.ColumnName = "TextoDescritor"
				colvarTextoDescritor.DataType = DbType.String
				colvarTextoDescritor.MaxLength = 0
				colvarTextoDescritor.AutoIncrement = False
				colvarTextoDescritor.IsNullable = True
				colvarTextoDescritor.IsPrimaryKey = False
				colvarTextoDescritor.IsForeignKey = False
				colvarTextoDescritor.IsReadOnly = False
				schema.Columns.Add(colvarTextoDescritor)

				' Storing the table in BaseSchema is what stops the Schema getter from calling
				' SetSQLProps again on later accesses.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_ObservacoesDescritoresMonitorizacao", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema rather than BaseSchema, so a query can be built before any instance
		''' exists.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a plain Integer, with no NULL handling. The XML attribute keeps the
		''' property's Pk_ casing, while the database column is PK_.
		''' </summary>
		<XmlAttribute("Pk_ObservacoesDescritoresMonitorizacao")> _
		Public Property Pk_ObservacoesDescritoresMonitorizacao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ObservacoesDescritoresMonitorizacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ObservacoesDescritoresMonitorizacao, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' A NULL year reads as 0, so 0 on its own cannot tell a stored zero from a missing
				' value. Use AnoLectivoHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. An XML round trip therefore carries only AnoLectivo, where NULL
		''' already appears as 0, so after deserialization the value comes back as 0 rather than
		''' NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True writes 0 only when the column is NULL
				' and leaves any existing value alone. Example: with AnoLectivo NULL, setting True
				' stores 0; with AnoLectivo 7, setting True keeps 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' FK_Aluno uses the same mapping as AnoLectivo: NULL reads as 0. Check
				' Fk_AlunoHasValue before treating 0 as a real reference.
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

		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Example: with Fk_Aluno at 42, setting True keeps 42. Setting False clears it to
				' NULL, after which Fk_Aluno reads 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Conteudo")> _
		Public Property Fk_Conteudo() As Integer
			Get
				' FK_Conteudo uses the same NULL-to-0 mapping. Fk_ConteudoHasValue separates a
				' stored 0 from NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Conteudo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Conteudo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ConteudoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Conteudo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Conteudo)
				If Not value Then
					SetColumnValue(Columns.Fk_Conteudo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Conteudo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Descritor")> _
		Public Property Fk_Descritor() As Integer
			Get
				' FK_Descritor uses the same NULL-to-0 mapping. Fk_DescritorHasValue is its
				' companion.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Descritor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Descritor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DescritorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Descritor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Descritor)
				If Not value Then
					SetColumnValue(Columns.Fk_Descritor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Descritor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Dominio")> _
		Public Property Fk_Dominio() As Integer
			Get
				' FK_Dominio uses the same NULL-to-0 mapping. Fk_DominioHasValue is its companion.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dominio)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Dominio, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DominioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dominio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dominio)
				If Not value Then
					SetColumnValue(Columns.Fk_Dominio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Dominio, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The string columns get no NULL substitution and have no HasValue companion. The getter
		''' returns whatever GetColumnValue(Of String) yields.
		''' </summary>
		<XmlAttribute("Texto")> _
		Public Property Texto() As String
			Get
				Return GetColumnValue(Of String)(Columns.Texto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Texto, value)
			End Set
		End Property

		<XmlAttribute("TextoConteudo")> _
		Public Property TextoConteudo() As String
			Get
				Return GetColumnValue(Of String)(Columns.TextoConteudo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TextoConteudo, value)
			End Set
		End Property

		<XmlAttribute("TextoDescritor")> _
		Public Property TextoDescritor() As String
			Get
				Return GetColumnValue(Of String)(Columns.TextoDescritor)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TextoDescritor, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 must match the position of the primary key in GetTableSchema. Each typed column
		''' property below follows the same rule for its own index.
		''' </summary>
		Public Shared ReadOnly Property Pk_ObservacoesDescritoresMonitorizacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ConteudoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DescritorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DominioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property TextoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property TextoConteudoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property TextoDescritorColumn() As TableSchema.TableColumn
			Get
				' Index 8 is the last column added in GetTableSchema. A new column appended there
				' would take index 9.
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The shared fields hold the exact column names given in GetTableSchema, and the property
		''' accessors look columns up by these strings. Renaming a column means changing both
		''' places.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member. This field meets
			''' that requirement and is not read anywhere in this class.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ObservacoesDescritoresMonitorizacao As String = "PK_ObservacoesDescritoresMonitorizacao"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Conteudo As String = "FK_Conteudo"
			Public Shared Fk_Descritor As String = "FK_Descritor"
			Public Shared Fk_Dominio As String = "FK_Dominio"
			Public Shared Texto As String = "Texto"
			Public Shared TextoConteudo As String = "TextoConteudo"
			Public Shared TextoDescritor As String = "TextoDescritor"
		End Structure
#End Region
	End Class
End Namespace
