Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_LinhaMatricula table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LinhaMatricula
		Inherits ActiveRecord(Of LinhaMatricula)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Blank new record. The schema is ensured first, defaults are applied, and MarkNew makes a
		''' later save insert a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False no defaults are applied at all; with True ForceDefaults is used instead of
		''' SetDefaults. Either way the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The single place that applies SetDefaults for the parameterless, key and column
		''' constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_LinhaMatricula equals keyID. The schema must be registered before
		''' LoadByKey maps the row into columns.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any one column. Pass a Columns field such as Columns.Fk_Matricula so the
		''' database name "FK_Matricula" is used.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point to the one-time schema build, called by every constructor and by
		''' Schema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' A Nothing BaseSchema triggers the build here, so static callers such as GrauColumn or
		''' CreateQuery never see an empty schema.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The layout is built once; while IsSchemaInitialized is True, nothing below runs.
			If Not IsSchemaInitialized Then
				' Binds table M_LinhaMatricula in owner dbo to the SubSonicProviderEnsinoBasico
				' provider, the same name used in AddSchema below.
				Dim schema As New TableSchema.Table("M_LinhaMatricula", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Ten columns are added in the order the typed accessors expect, indexes 0 to 9.
				' The key is first, auto-increment and non-nullable; all others allow NULL.
				Dim colvarPk_LinhaMatricula As New TableSchema.TableColumn(schema)
				colvarPk_LinhaMatricula.ColumnName = "PK_LinhaMatricula"
				colvarPk_LinhaMatricula.DataType = DbType.Int32
				colvarPk_LinhaMatricula.MaxLength = 0
				colvarPk_LinhaMatricula.AutoIncrement = True
				colvarPk_LinhaMatricula.IsNullable = False
				colvarPk_LinhaMatricula.IsPrimaryKey = True
				colvarPk_LinhaMatricula.IsForeignKey = False
				colvarPk_LinhaMatricula.IsReadOnly = False
				schema.Columns.Add(colvarPk_LinhaMatricula)

				' CreatedOn, DataSituacao and ModifiedOn are nullable DateTime columns. Their
				' properties substitute a fixed DateTime for NULL and expose HasValue companions.
				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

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

				Dim colvarFk_OfertaTurno As New TableSchema.TableColumn(schema)
				colvarFk_OfertaTurno.ColumnName = "FK_OfertaTurno"
				colvarFk_OfertaTurno.DataType = DbType.Int32
				colvarFk_OfertaTurno.MaxLength = 0
				colvarFk_OfertaTurno.AutoIncrement = False
				colvarFk_OfertaTurno.IsNullable = True
				colvarFk_OfertaTurno.IsPrimaryKey = False
				colvarFk_OfertaTurno.IsForeignKey = False
				colvarFk_OfertaTurno.IsReadOnly = False
				schema.Columns.Add(colvarFk_OfertaTurno)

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

				' Grau is a nullable Int32, so its property follows the same NULL-to-0 rule as the
				' foreign-key columns.
				Dim colvarGrau As New TableSchema.TableColumn(schema)
				colvarGrau.ColumnName = "Grau"
				colvarGrau.DataType = DbType.Int32
				colvarGrau.MaxLength = 0
				colvarGrau.AutoIncrement = False
				colvarGrau.IsNullable = True
				colvarGrau.IsPrimaryKey = False
				colvarGrau.IsForeignKey = False
				colvarGrau.IsReadOnly = False
				schema.Columns.Add(colvarGrau)

				' TransitaAno is a nullable Boolean. NULL reads as False, and TransitaAnoHasValue
				' distinguishes the two.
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

				Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				schema.Columns.Add(colvarModifiedOn)

				' ModifiedBy is the only string column and is added last, index 9. Its property
				' has no NULL substitute and no HasValue companion.
				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 0
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

				' Stored on the base class and registered with the provider only after all ten
				' columns exist, so neither holds a partial layout.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_LinhaMatricula", schema)
			End If
		End Sub

		''' <summary>
		''' Query over M_LinhaMatricula. Schema is read first, so the layout is built if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Plain Integer because the key column is non-nullable and database-generated.
		''' </summary>
		<XmlAttribute("Pk_LinhaMatricula")> _
		Public Property Pk_LinhaMatricula() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LinhaMatricula)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LinhaMatricula, value)
			End Set
		End Property

		''' <summary>
		''' A NULL CreatedOn reads back as the constant DateTime built in this getter, not as
		''' DateTime.MinValue. Compare against that constant or use CreatedOnHasValue to detect an
		''' absent value.
		''' </summary>
		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		''' <summary>
		''' Hidden from XML, so a NULL CreatedOn serializes as the placeholder DateTime returned by
		''' the getter.
		''' </summary>
		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False sets NULL. True on a NULL column writes the same placeholder the getter
				' returns, so the value read back does not change but HasValue becomes True. An
				' existing date is left alone.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Same placeholder rule as CreatedOn. Reading DataSituacao alone cannot tell an absent
		''' date from a stored one equal to the placeholder.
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

		<XmlIgnore()> _
		Public Property DataSituacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSituacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Reads the current value so that True fills only a NULL column, with the same
				' placeholder DateTime the getter uses.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSituacao)
				If Not value Then
					SetColumnValue(Columns.DataSituacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataSituacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. Fk_MatriculaHasValue separates a stored 0 from a missing reference, and
		''' assigning any value, 0 included, makes HasValue True.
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
		''' Same NULL-to-0 convention. Use Fk_OfertaTurnoHasValue when 0 could be a stored value.
		''' </summary>
		<XmlAttribute("Fk_OfertaTurno")> _
		Public Property Fk_OfertaTurno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_OfertaTurno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_OfertaTurnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears to NULL; True writes 0 only if the column is NULL. Trace: NULL then
				' True gives 0; 12 then True stays 12.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno)
				If Not value Then
					SetColumnValue(Columns.Fk_OfertaTurno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_OfertaTurno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. Check Fk_SituacaoMatriculaHasValue before treating 0 as a stored value.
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
		''' Grau reads 0 for NULL, so a stored 0 and an unset value look the same without
		''' GrauHasValue.
		''' </summary>
		<XmlAttribute("Grau")> _
		Public Property Grau() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Grau)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Grau, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property GrauHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Grau) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Grau)
				If Not value Then
					SetColumnValue(Columns.Grau, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Grau, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The getter returns False for NULL. Writing False through the setter stores an actual
		''' False, which makes TransitaAnoHasValue True.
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
				' On a NULL column, True stores False as a placeholder and never flips an existing
				' True or False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TransitaAno)
				If Not value Then
					SetColumnValue(Columns.TransitaAno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TransitaAno, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Same placeholder rule as the other DateTime columns. ModifiedOnHasValue reports whether
		''' a real value is stored.
		''' </summary>
		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True fills only a NULL column, using the getter's placeholder
				' DateTime.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Returned directly from GetColumnValue(Of String), with no substitute value for NULL.
		''' </summary>
		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is PK_LinhaMatricula because GetTableSchema adds the key first. Every accessor
		''' below depends on that add order.
		''' </summary>
		Public Shared ReadOnly Property Pk_LinhaMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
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

		Public Shared ReadOnly Property Fk_OfertaTurnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SituacaoMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6 is Grau only while six columns precede it in GetTableSchema; reordering shifts
		''' this lookup silently.
		''' </summary>
		Public Shared ReadOnly Property GrauColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property TransitaAnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9 is the last of the ten columns, ModifiedBy.
		''' </summary>
		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names used by the property getters and setters. The Pk/Fk field names
		''' map to the PK_/FK_ names in the database.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present because a Visual Basic Structure needs at least one instance member, and
			''' every other field here is Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_LinhaMatricula As String = "PK_LinhaMatricula"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared DataSituacao As String = "DataSituacao"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared Fk_OfertaTurno As String = "FK_OfertaTurno"
			Public Shared Fk_SituacaoMatricula As String = "FK_SituacaoMatricula"
			Public Shared Grau As String = "Grau"
			Public Shared TransitaAno As String = "TransitaAno"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared ModifiedBy As String = "ModifiedBy"
		End Structure
#End Region
	End Class
End Namespace
