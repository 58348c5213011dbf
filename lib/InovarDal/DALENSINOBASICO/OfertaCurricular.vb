Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_OfertaCurricular table.
	''' </summary>
	<Serializable()> _
	Public Partial Class OfertaCurricular
		Inherits ActiveRecord(Of OfertaCurricular)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is built first, then SetDefaults runs, then
		''' MarkNew flags the record so a later save inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Does not call SetDefaults. ForceDefaults runs only when useDatabaseDefaults is True, and
		''' the record is marked new in both cases.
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
		''' Loads by primary key after defaults are applied, so columns the load leaves unfilled
		''' keep their defaults. The record is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a column name and value. Names from the Columns structure match the schema
		''' exactly, including the PK_ and FK_ casing.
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
		''' Builds the schema on first access, so CreateQuery and the typed column properties can be
		''' used without an instance.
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
		''' Built only while IsSchemaInitialized is false. The Add order defines the indices the
		''' typed column properties read: 0 PK, 1 CargaHorariaSemanal, 2 ExcepcaoPontualidade, 3
		''' FK_MatrizCurricular, 4 FK_Turma, 5 MaximoFaltas, 6 ModifiedBy, 7 ModifiedOn, 8
		''' FK_DistribuicaoCurricular, 9 CreatedBy, 10 CreatedOn.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name here must equal the one used with DataService.Providers at the
				' end of this method.
				Dim schema As New TableSchema.Table("M_OfertaCurricular", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_OfertaCurricular As New TableSchema.TableColumn(schema)
				colvarPk_OfertaCurricular.ColumnName = "PK_OfertaCurricular"
				colvarPk_OfertaCurricular.DataType = DbType.Int32
				colvarPk_OfertaCurricular.MaxLength = 0
				' The key is auto-increment and not nullable, so its value comes from the database
				' on insert.
				colvarPk_OfertaCurricular.AutoIncrement = True
				colvarPk_OfertaCurricular.IsNullable = False
				colvarPk_OfertaCurricular.IsPrimaryKey = True
				colvarPk_OfertaCurricular.IsForeignKey = False
				colvarPk_OfertaCurricular.IsReadOnly = False
				schema.Columns.Add(colvarPk_OfertaCurricular)

				Dim colvarCargaHorariaSemanal As New TableSchema.TableColumn(schema)
				colvarCargaHorariaSemanal.ColumnName = "CargaHorariaSemanal"
				colvarCargaHorariaSemanal.DataType = DbType.Int32
				colvarCargaHorariaSemanal.MaxLength = 0
				colvarCargaHorariaSemanal.AutoIncrement = False
				colvarCargaHorariaSemanal.IsNullable = True
				colvarCargaHorariaSemanal.IsPrimaryKey = False
				colvarCargaHorariaSemanal.IsForeignKey = False
				colvarCargaHorariaSemanal.IsReadOnly = False
				schema.Columns.Add(colvarCargaHorariaSemanal)

				Dim colvarExcepcaoPontualidade As New TableSchema.TableColumn(schema)
				colvarExcepcaoPontualidade.ColumnName = "ExcepcaoPontualidade"
				' This is a nullable Boolean column, so it has three states: True, False and NULL.
				' The property pair below exposes all three.
				colvarExcepcaoPontualidade.DataType = DbType.Boolean
				colvarExcepcaoPontualidade.MaxLength = 0
				colvarExcepcaoPontualidade.AutoIncrement = False
				colvarExcepcaoPontualidade.IsNullable = True
				colvarExcepcaoPontualidade.IsPrimaryKey = False
				colvarExcepcaoPontualidade.IsForeignKey = False
				colvarExcepcaoPontualidade.IsReadOnly = False
				schema.Columns.Add(colvarExcepcaoPontualidade)

				Dim colvarFk_MatrizCurricular As New TableSchema.TableColumn(schema)
				colvarFk_MatrizCurricular.ColumnName = "FK_MatrizCurricular"
				colvarFk_MatrizCurricular.DataType = DbType.Int32
				colvarFk_MatrizCurricular.MaxLength = 0
				colvarFk_MatrizCurricular.AutoIncrement = False
				colvarFk_MatrizCurricular.IsNullable = True
				colvarFk_MatrizCurricular.IsPrimaryKey = False
				' None of the FK_ columns is flagged as a foreign key in this metadata.
				colvarFk_MatrizCurricular.IsForeignKey = False
				colvarFk_MatrizCurricular.IsReadOnly = False
				schema.Columns.Add(colvarFk_MatrizCurricular)

				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = False
				colvarFk_Turma.IsReadOnly = False
				schema.Columns.Add(colvarFk_Turma)

				Dim colvarMaximoFaltas As New TableSchema.TableColumn(schema)
				colvarMaximoFaltas.ColumnName = "MaximoFaltas"
				' MaximoFaltas is stored as a string, not an integer. This class does no numeric
				' conversion on it.
				colvarMaximoFaltas.DataType = DbType.String
				colvarMaximoFaltas.MaxLength = 0
				colvarMaximoFaltas.AutoIncrement = False
				colvarMaximoFaltas.IsNullable = True
				colvarMaximoFaltas.IsPrimaryKey = False
				colvarMaximoFaltas.IsForeignKey = False
				colvarMaximoFaltas.IsReadOnly = False
				schema.Columns.Add(colvarMaximoFaltas)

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

				Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				' The DateTime audit columns are nullable. Their properties map NULL to a fixed
				' DateTime, as shown below.
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				schema.Columns.Add(colvarModifiedOn)

				' FK_DistribuicaoCurricular is added after the modification columns, so its index
				' is 8. It does not sit next to the other FK_ columns.
				Dim colvarFk_DistribuicaoCurricular As New TableSchema.TableColumn(schema)
				colvarFk_DistribuicaoCurricular.ColumnName = "FK_DistribuicaoCurricular"
				colvarFk_DistribuicaoCurricular.DataType = DbType.Int32
				colvarFk_DistribuicaoCurricular.MaxLength = 0
				colvarFk_DistribuicaoCurricular.AutoIncrement = False
				colvarFk_DistribuicaoCurricular.IsNullable = True
				colvarFk_DistribuicaoCurricular.IsPrimaryKey = False
				colvarFk_DistribuicaoCurricular.IsForeignKey = False
				colvarFk_DistribuicaoCurricular.IsReadOnly = False
				schema.Columns.Add(colvarFk_DistribuicaoCurricular)

				Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.String
				colvarCreatedBy.MaxLength = 0
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				schema.Columns.Add(colvarCreatedBy)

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

				' Assigning BaseSchema here is what lets the Schema getter skip SetSQLProps on
				' later calls.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_OfertaCurricular", schema)
			End If
		End Sub

		''' <summary>
		''' Uses Schema, so the table metadata is built on demand if no instance has been created
		''' yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_OfertaCurricular")> _
		Public Property Pk_OfertaCurricular() As Integer
			Get
				' The key is read as a plain Integer, with no NULL mapping.
				Return GetColumnValue(Of Integer)(Columns.Pk_OfertaCurricular)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_OfertaCurricular, value)
			End Set
		End Property

		<XmlAttribute("CargaHorariaSemanal")> _
		Public Property CargaHorariaSemanal() As Integer
			Get
				' A NULL weekly load reads as 0, which is indistinguishable from a stored 0 unless
				' CargaHorariaSemanalHasValue is checked.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHorariaSemanal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CargaHorariaSemanal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CargaHorariaSemanalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHorariaSemanal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True writes 0 only when the column is NULL.
				' Example: with CargaHorariaSemanal at 5, setting True keeps 5.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHorariaSemanal)
				If Not value Then
					SetColumnValue(Columns.CargaHorariaSemanal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CargaHorariaSemanal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ExcepcaoPontualidade")> _
		Public Property ExcepcaoPontualidade() As Boolean
			Get
				' NULL reads as False, so False is ambiguous. ExcepcaoPontualidadeHasValue tells
				' an explicit False from a missing value.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExcepcaoPontualidade)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ExcepcaoPontualidade, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ExcepcaoPontualidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ExcepcaoPontualidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a NULL column stores False, not True. It only makes the value
				' present, and an existing True is left unchanged.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExcepcaoPontualidade)
				If Not value Then
					SetColumnValue(Columns.ExcepcaoPontualidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ExcepcaoPontualidade, False)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_MatrizCurricular")> _
		Public Property Fk_MatrizCurricular() As Integer
			Get
				' FK_MatrizCurricular uses the same NULL-to-0 mapping as the other integer
				' columns.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatrizCurricular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatrizCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If Not value Then
					SetColumnValue(Columns.Fk_MatrizCurricular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatrizCurricular, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' FK_Turma uses the same NULL-to-0 mapping. Fk_TurmaHasValue tells the two cases
				' apart.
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
		''' Excluded from XML, like every HasValue property here. A NULL FK_Turma therefore
		''' serializes as 0 and comes back as 0.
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

		<XmlAttribute("MaximoFaltas")> _
		Public Property MaximoFaltas() As String
			Get
				' The string is returned unchanged, with no NULL substitution and no HasValue
				' companion.
				Return GetColumnValue(Of String)(Columns.MaximoFaltas)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MaximoFaltas, value)
			End Set
		End Property

		''' <summary>
		''' ModifiedBy and CreatedBy are plain string pass-throughs to their columns.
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

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				' A NULL ModifiedOn reads as the fixed DateTime constructed here. A stored value
				' equal to that DateTime can only be told apart through ModifiedOnHasValue.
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
				' Setting True on a NULL column writes the same fixed DateTime the getter returns
				' for NULL, so the two stay consistent. Setting False writes NULL.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_DistribuicaoCurricular")> _
		Public Property Fk_DistribuicaoCurricular() As Integer
			Get
				' FK_DistribuicaoCurricular uses the same NULL-to-0 mapping as the other integer
				' columns.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DistribuicaoCurricular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_DistribuicaoCurricular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DistribuicaoCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DistribuicaoCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Example: with FK_DistribuicaoCurricular at 3, setting True keeps 3. Setting
				' False clears it to NULL, and the getter then returns 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DistribuicaoCurricular)
				If Not value Then
					SetColumnValue(Columns.Fk_DistribuicaoCurricular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_DistribuicaoCurricular, 0)
				End If
			End Set
		End Property

		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property

		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				' CreatedOn mirrors ModifiedOn. NULL reads as the same fixed DateTime, and
				' CreatedOnHasValue separates the two cases.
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

		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on NULL writes the getter's fixed DateTime. Setting False writes
				' NULL.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property returns the column at the index fixed by the Add order in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_OfertaCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CargaHorariaSemanalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ExcepcaoPontualidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatrizCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property MaximoFaltasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8 points at FK_DistribuicaoCurricular because that column was added after
		''' ModifiedOn.
		''' </summary>
		Public Shared ReadOnly Property Fk_DistribuicaoCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				' Index 10 is the last column added. Appending a column in GetTableSchema gives it
				' index 11.
				Return Schema.Columns(10)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The shared fields must equal the ColumnName strings set in GetTableSchema, because the
		''' property accessors address columns through them.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present because a Visual Basic Structure requires an instance member. It is not read
			''' anywhere in this class.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_OfertaCurricular As String = "PK_OfertaCurricular"
			Public Shared CargaHorariaSemanal As String = "CargaHorariaSemanal"
			Public Shared ExcepcaoPontualidade As String = "ExcepcaoPontualidade"
			Public Shared Fk_MatrizCurricular As String = "FK_MatrizCurricular"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared MaximoFaltas As String = "MaximoFaltas"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared Fk_DistribuicaoCurricular As String = "FK_DistribuicaoCurricular"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared CreatedOn As String = "CreatedOn"
		End Structure
#End Region
	End Class
End Namespace
