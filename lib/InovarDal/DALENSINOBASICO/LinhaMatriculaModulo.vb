Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_LinhaMatriculaModulo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LinhaMatriculaModulo
		Inherits ActiveRecord(Of LinhaMatriculaModulo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record. The schema must exist before SetDefaults runs, because the
		''' record's columns come from that definition. MarkNew comes last so a later save inserts a
		''' row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults. With False,
		''' no defaults are applied at all. With True, ForceDefaults supplies them instead. In both
		''' cases the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the three constructors that load or create with defaults (the parameterless, key
		''' and column/value ones) one shared default-setting step.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value. Defaults are applied first and then
		''' replaced by what LoadByKey reads. MarkNew is not called here, unlike the blank-record
		''' constructors.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column against a value. Pass a name from the Columns structure,
		''' such as Columns.Fk_Matricula, so it names a column that exists in this schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. It only delegates to GetTableSchema, whose
		''' IsSchemaInitialized guard turns repeat calls into a single check.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the definition lazily when BaseSchema is still Nothing. This lets shared members
		''' such as CreateQuery and the typed column accessors work before any instance has been
		''' constructed.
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
		''' The body runs only while IsSchemaInitialized is false. It defines twelve columns, stores
		''' the result in BaseSchema and registers it with the provider under the table name. The
		''' order of the Add calls fixes the positions the typed column accessors use: 0 for the key
		''' up to 11 for FK_LinhaMatricula. Inserting or reordering a column here means renumbering
		''' those accessors.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name appears again in the registration call at the end of this
				' block, so change both literals together.
				Dim schema As New TableSchema.Table("M_LinhaMatriculaModulo", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' This is the only non-nullable column and the only primary key. AutoIncrement
				' marks it as generated on insert, so a new record does not need to set it.
				Dim colvarPk_LinhaMatriculaModulo As New TableSchema.TableColumn(schema)
				colvarPk_LinhaMatriculaModulo.ColumnName = "PK_LinhaMatriculaModulo"
				colvarPk_LinhaMatriculaModulo.DataType = DbType.Int32
				colvarPk_LinhaMatriculaModulo.MaxLength = 0
				colvarPk_LinhaMatriculaModulo.AutoIncrement = True
				colvarPk_LinhaMatriculaModulo.IsNullable = False
				colvarPk_LinhaMatriculaModulo.IsPrimaryKey = True
				colvarPk_LinhaMatriculaModulo.IsForeignKey = False
				colvarPk_LinhaMatriculaModulo.IsReadOnly = False
				schema.Columns.Add(colvarPk_LinhaMatriculaModulo)

				' Every column from here on is nullable. That is why each matching property below
				' maps NULL to a placeholder value and, except Nota, has a HasValue companion.
				Dim colvarDataNota As New TableSchema.TableColumn(schema)
				colvarDataNota.ColumnName = "DataNota"
				colvarDataNota.DataType = DbType.DateTime
				colvarDataNota.MaxLength = 0
				colvarDataNota.AutoIncrement = False
				colvarDataNota.IsNullable = True
				colvarDataNota.IsPrimaryKey = False
				colvarDataNota.IsForeignKey = False
				colvarDataNota.IsReadOnly = False
				schema.Columns.Add(colvarDataNota)

				Dim colvarDataSituacao As New TableSchema.TableColumn(schema)
				colvarDataSituacao.ColumnName = "DataSituacao"
				colvarDataSituacao.DataType = DbType.DateTime
				colvarDataSituacao.MaxLength = 0
				colvarDataSituacao.AutoIncrement = False
				colvarDataSituacao.IsNullable = True
				colvarDataSituacao.IsPrimaryKey = False
				colvarDataSituacao.IsForeignKey = False
				colvarDataSituacao.IsReadOnly = False
				schema.Columns.Add(colvarDataSituacao)

				' All the FK_ columns hold Integer values but are declared with IsForeignKey =
				' False, so this schema records no relation for any of them.
				Dim colvarFk_Matricula As New TableSchema.TableColumn(schema)
				colvarFk_Matricula.ColumnName = "FK_Matricula"
				colvarFk_Matricula.DataType = DbType.Int32
				colvarFk_Matricula.MaxLength = 0
				colvarFk_Matricula.AutoIncrement = False
				colvarFk_Matricula.IsNullable = True
				colvarFk_Matricula.IsPrimaryKey = False
				colvarFk_Matricula.IsForeignKey = False
				colvarFk_Matricula.IsReadOnly = False
				schema.Columns.Add(colvarFk_Matricula)

				Dim colvarFk_OfertaTurnoModulo As New TableSchema.TableColumn(schema)
				colvarFk_OfertaTurnoModulo.ColumnName = "FK_OfertaTurnoModulo"
				colvarFk_OfertaTurnoModulo.DataType = DbType.Int32
				colvarFk_OfertaTurnoModulo.MaxLength = 0
				colvarFk_OfertaTurnoModulo.AutoIncrement = False
				colvarFk_OfertaTurnoModulo.IsNullable = True
				colvarFk_OfertaTurnoModulo.IsPrimaryKey = False
				colvarFk_OfertaTurnoModulo.IsForeignKey = False
				colvarFk_OfertaTurnoModulo.IsReadOnly = False
				schema.Columns.Add(colvarFk_OfertaTurnoModulo)

				Dim colvarFk_SituacaoMatricula As New TableSchema.TableColumn(schema)
				colvarFk_SituacaoMatricula.ColumnName = "FK_SituacaoMatricula"
				colvarFk_SituacaoMatricula.DataType = DbType.Int32
				colvarFk_SituacaoMatricula.MaxLength = 0
				colvarFk_SituacaoMatricula.AutoIncrement = False
				colvarFk_SituacaoMatricula.IsNullable = True
				colvarFk_SituacaoMatricula.IsPrimaryKey = False
				colvarFk_SituacaoMatricula.IsForeignKey = False
				colvarFk_SituacaoMatricula.IsReadOnly = False
				schema.Columns.Add(colvarFk_SituacaoMatricula)

				Dim colvarFk_SituacaoModulo As New TableSchema.TableColumn(schema)
				colvarFk_SituacaoModulo.ColumnName = "FK_SituacaoModulo"
				colvarFk_SituacaoModulo.DataType = DbType.Int32
				colvarFk_SituacaoModulo.MaxLength = 0
				colvarFk_SituacaoModulo.AutoIncrement = False
				colvarFk_SituacaoModulo.IsNullable = True
				colvarFk_SituacaoModulo.IsPrimaryKey = False
				colvarFk_SituacaoModulo.IsForeignKey = False
				colvarFk_SituacaoModulo.IsReadOnly = False
				schema.Columns.Add(colvarFk_SituacaoModulo)

				' Nota is stored as a string, not a number. Unlike the other nullable columns, its
				' property passes NULL through as Nothing instead of substituting a placeholder.
				Dim colvarNota As New TableSchema.TableColumn(schema)
				colvarNota.ColumnName = "Nota"
				colvarNota.DataType = DbType.String
				colvarNota.MaxLength = 0
				colvarNota.AutoIncrement = False
				colvarNota.IsNullable = True
				colvarNota.IsPrimaryKey = False
				colvarNota.IsForeignKey = False
				colvarNota.IsReadOnly = False
				schema.Columns.Add(colvarNota)

				Dim colvarNotaPorEquivalencia As New TableSchema.TableColumn(schema)
				colvarNotaPorEquivalencia.ColumnName = "NotaPorEquivalencia"
				colvarNotaPorEquivalencia.DataType = DbType.Boolean
				colvarNotaPorEquivalencia.MaxLength = 0
				colvarNotaPorEquivalencia.AutoIncrement = False
				colvarNotaPorEquivalencia.IsNullable = True
				colvarNotaPorEquivalencia.IsPrimaryKey = False
				colvarNotaPorEquivalencia.IsForeignKey = False
				colvarNotaPorEquivalencia.IsReadOnly = False
				schema.Columns.Add(colvarNotaPorEquivalencia)

				Dim colvarTransitaAno As New TableSchema.TableColumn(schema)
				colvarTransitaAno.ColumnName = "TransitaAno"
				colvarTransitaAno.DataType = DbType.Boolean
				colvarTransitaAno.MaxLength = 0
				colvarTransitaAno.AutoIncrement = False
				colvarTransitaAno.IsNullable = True
				colvarTransitaAno.IsPrimaryKey = False
				colvarTransitaAno.IsForeignKey = False
				colvarTransitaAno.IsReadOnly = False
				schema.Columns.Add(colvarTransitaAno)

				Dim colvarFk_DistribuicaoModulo As New TableSchema.TableColumn(schema)
				colvarFk_DistribuicaoModulo.ColumnName = "FK_DistribuicaoModulo"
				colvarFk_DistribuicaoModulo.DataType = DbType.Int32
				colvarFk_DistribuicaoModulo.MaxLength = 0
				colvarFk_DistribuicaoModulo.AutoIncrement = False
				colvarFk_DistribuicaoModulo.IsNullable = True
				colvarFk_DistribuicaoModulo.IsPrimaryKey = False
				colvarFk_DistribuicaoModulo.IsForeignKey = False
				colvarFk_DistribuicaoModulo.IsReadOnly = False
				schema.Columns.Add(colvarFk_DistribuicaoModulo)

				Dim colvarFk_LinhaMatricula As New TableSchema.TableColumn(schema)
				colvarFk_LinhaMatricula.ColumnName = "FK_LinhaMatricula"
				colvarFk_LinhaMatricula.DataType = DbType.Int32
				colvarFk_LinhaMatricula.MaxLength = 0
				colvarFk_LinhaMatricula.AutoIncrement = False
				colvarFk_LinhaMatricula.IsNullable = True
				colvarFk_LinhaMatricula.IsPrimaryKey = False
				colvarFk_LinhaMatricula.IsForeignKey = False
				colvarFk_LinhaMatricula.IsReadOnly = False
				schema.Columns.Add(colvarFk_LinhaMatricula)

				' Once BaseSchema is assigned, the Schema property stops calling SetSQLProps.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_LinhaMatriculaModulo", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema rather than BaseSchema, so the table definition gets built if this
		''' is the class's first use.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer rather than a nullable one, since the schema declares this
		''' column non-nullable.
		''' </summary>
		<XmlAttribute("Pk_LinhaMatriculaModulo")> _
		Public Property Pk_LinhaMatriculaModulo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LinhaMatriculaModulo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LinhaMatriculaModulo, value)
			End Set
		End Property

		''' <summary>
		''' A NULL DataNota reads as the placeholder DateTime built here, so this getter alone
		''' cannot tell NULL from a stored placeholder; DataNotaHasValue can. The setter always
		''' stores a real value, never NULL.
		''' </summary>
		<XmlAttribute("DataNota")> _
		Public Property DataNota() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNota)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataNota, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML output. Setting False writes NULL. Setting True
		''' writes the placeholder only when the column is currently NULL and leaves an existing
		''' date unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataNotaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNota) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNota)
				If Not value Then
					SetColumnValue(Columns.DataNota, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataNota, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same placeholder rule as DataNota. Because the HasValue flag is excluded from
		''' XML, a NULL DataSituacao serializes as the placeholder and deserializes into a stored
		''' value, not NULL.
		''' </summary>
		<XmlAttribute("DataSituacao")> _
		Public Property DataSituacao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSituacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataSituacao, value)
			End Set
		End Property

		''' <summary>
		''' Reports whether DataSituacao is non-NULL. Setting True on a NULL column stores the
		''' placeholder; setting False clears it.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataSituacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSituacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSituacao)
				If Not value Then
					SetColumnValue(Columns.DataSituacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataSituacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. Example: with FK_Matricula NULL, this returns 0 and
		''' Fk_MatriculaHasValue is False. After assigning 0, this still returns 0 but
		''' Fk_MatriculaHasValue becomes True, so only the flag tells the two cases apart.
		''' </summary>
		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Matricula, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores 0. Setting True on a column already holding 7 keeps
		''' 7. Setting False always clears the column to NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps NULL to 0 just like Fk_Matricula; use Fk_OfertaTurnoModuloHasValue to tell NULL
		''' from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_OfertaTurnoModulo")> _
		Public Property Fk_OfertaTurnoModulo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoModulo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_OfertaTurnoModulo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_OfertaTurnoModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoModulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoModulo)
				If Not value Then
					SetColumnValue(Columns.Fk_OfertaTurnoModulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_OfertaTurnoModulo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps NULL to 0; Fk_SituacaoMatriculaHasValue is the only way to tell NULL from a stored
		''' 0.
		''' </summary>
		<XmlAttribute("Fk_SituacaoMatricula")> _
		Public Property Fk_SituacaoMatricula() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SituacaoMatricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_SituacaoMatricula, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_SituacaoMatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SituacaoMatricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SituacaoMatricula)
				If Not value Then
					SetColumnValue(Columns.Fk_SituacaoMatricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_SituacaoMatricula, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps NULL to 0; check Fk_SituacaoModuloHasValue before treating 0 as a real key.
		''' </summary>
		<XmlAttribute("Fk_SituacaoModulo")> _
		Public Property Fk_SituacaoModulo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SituacaoModulo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_SituacaoModulo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_SituacaoModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SituacaoModulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SituacaoModulo)
				If Not value Then
					SetColumnValue(Columns.Fk_SituacaoModulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_SituacaoModulo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' There is no HasValue companion. The getter returns Nothing directly when the column is
		''' NULL, so callers must handle Nothing themselves.
		''' </summary>
		<XmlAttribute("Nota")> _
		Public Property Nota() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, so an unset flag and an explicit False look the same here;
		''' NotaPorEquivalenciaHasValue separates them.
		''' </summary>
		<XmlAttribute("NotaPorEquivalencia")> _
		Public Property NotaPorEquivalencia() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaPorEquivalencia)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.NotaPorEquivalencia, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores False. The getter's result does not change, but the
		''' column stops being NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property NotaPorEquivalenciaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaPorEquivalencia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaPorEquivalencia)
				If Not value Then
					SetColumnValue(Columns.NotaPorEquivalencia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NotaPorEquivalencia, False)
				End If
			End Set
		End Property

		''' <summary>
		''' The column has three stored states (NULL, True and False), but this getter exposes only
		''' two; TransitaAnoHasValue exposes the third.
		''' </summary>
		<XmlAttribute("TransitaAno")> _
		Public Property TransitaAno() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TransitaAno)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TransitaAno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TransitaAnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TransitaAno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TransitaAno)
				If Not value Then
					SetColumnValue(Columns.TransitaAno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TransitaAno, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps NULL to 0; Fk_DistribuicaoModuloHasValue tells NULL from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_DistribuicaoModulo")> _
		Public Property Fk_DistribuicaoModulo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DistribuicaoModulo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_DistribuicaoModulo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DistribuicaoModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DistribuicaoModulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DistribuicaoModulo)
				If Not value Then
					SetColumnValue(Columns.Fk_DistribuicaoModulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_DistribuicaoModulo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps NULL to 0; Fk_LinhaMatriculaHasValue tells NULL from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_LinhaMatricula")> _
		Public Property Fk_LinhaMatricula() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_LinhaMatricula, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_LinhaMatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula)
				If Not value Then
					SetColumnValue(Columns.Fk_LinhaMatricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_LinhaMatricula, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed accessor indexes Schema.Columns by position, so its number must match the
		''' order of the Add calls in GetTableSchema. Going through Schema builds the definition on
		''' first use.
		''' </summary>
		Public Shared ReadOnly Property Pk_LinhaMatriculaModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataNotaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataSituacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_OfertaTurnoModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SituacaoMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SituacaoModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NotaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property NotaPorEquivalenciaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property TransitaAnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DistribuicaoModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_LinhaMatriculaColumn() As TableSchema.TableColumn
			Get
				' Index 11 is the last of the twelve columns; a column appended in GetTableSchema
				' would take index 12.
				Return Schema.Columns(11)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These strings are the column names used by every property getter and setter. Each must
		''' equal a ColumnName set in GetTableSchema: the field names use Pk_ and Fk_, but the
		''' values keep the PK_ and FK_ spelling of the schema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_LinhaMatriculaModulo As String = "PK_LinhaMatriculaModulo"
			Public Shared DataNota As String = "DataNota"
			Public Shared DataSituacao As String = "DataSituacao"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared Fk_OfertaTurnoModulo As String = "FK_OfertaTurnoModulo"
			Public Shared Fk_SituacaoMatricula As String = "FK_SituacaoMatricula"
			Public Shared Fk_SituacaoModulo As String = "FK_SituacaoModulo"
			Public Shared Nota As String = "Nota"
			Public Shared NotaPorEquivalencia As String = "NotaPorEquivalencia"
			Public Shared TransitaAno As String = "TransitaAno"
			Public Shared Fk_DistribuicaoModulo As String = "FK_DistribuicaoModulo"
			Public Shared Fk_LinhaMatricula As String = "FK_LinhaMatricula"
		End Structure
#End Region
	End Class
End Namespace
