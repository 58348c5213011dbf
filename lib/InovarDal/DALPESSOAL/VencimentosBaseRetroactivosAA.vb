Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosBaseRetroactivosAA table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosBaseRetroactivosAA
		Inherits ActiveRecord(Of VencimentosBaseRetroactivosAA)

#Region ".ctors and Default Settings"
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults. With True it
		''' runs ForceDefaults from the ActiveRecord base. With False no default step runs at all,
		''' so every column keeps whatever value the base gives it until a property is set. The
		''' record is still flagged new either way.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the constructors one shared call point for SetDefaults. The parameterless, key and
		''' column-value constructors go through it, while the Boolean constructor skips it on
		''' purpose.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its key value. The defaults applied just before are then
		''' replaced by whatever LoadByKey reads. keyID is passed on as an Object, so a caller must
		''' supply something the base can match against the Int32 column
		''' PK_VencimentoBaseRetroativoAA, the only column flagged IsPrimaryKey in GetTableSchema.
		''' Unlike the first two constructors, no MarkNew call is made here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column rather than the key. columnName should be one of the
		''' Columns constants so it matches a ColumnName registered in GetTableSchema. For example,
		''' Columns.AnoDoRetroativo with value 2020 asks the base to load using the AnoDoRetroativo
		''' column.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the column list exists before SetDefaults,
		''' LoadByKey or LoadByParam need it. Because it is Shared and GetTableSchema returns early
		''' once IsSchemaInitialized is true, repeated construction does not rebuild the schema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' A lazy accessor. The typed column properties and CreateQuery all go through it, so they
		''' work even before any instance has been constructed. The first such call finds BaseSchema
		''' Nothing, builds it, and later calls return the same shared table object.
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
		''' Builds the in-memory description of the table exactly once, guarded by
		''' IsSchemaInitialized. The order of the Columns.Add calls fixes each column's position,
		''' from 0 for FK_VencimentoBase to 18 for DeletedBy. The typed column properties read those
		''' positions by number, so inserting, removing or reordering a block here shifts every
		''' accessor after it.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name here and the one in the AddSchema call at the end must be the
				' same configured provider. If they differ, the schema is built against one
				' provider and registered on another. SchemaName is dbo, so the table is addressed
				' as dbo.VencimentosBaseRetroactivosAA.
				Dim schema As New TableSchema.Table("VencimentosBaseRetroactivosAA", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Position 0. Every column block sets the same eight attributes, and only the
				' name, DbType, nullability and key flags differ from one block to the next. This
				' foreign-key-named column still has IsForeignKey False, so the schema records no
				' relationship for it.
				Dim colvarFk_VencimentoBase As New TableSchema.TableColumn(schema)
				colvarFk_VencimentoBase.ColumnName = "FK_VencimentoBase"
				colvarFk_VencimentoBase.DataType = DbType.Int32
				' MaxLength 0 appears on every column in this method, numeric, Boolean and string
				' alike.
				colvarFk_VencimentoBase.MaxLength = 0
				colvarFk_VencimentoBase.AutoIncrement = False
				colvarFk_VencimentoBase.IsNullable = True
				colvarFk_VencimentoBase.IsPrimaryKey = False
				colvarFk_VencimentoBase.IsForeignKey = False
				colvarFk_VencimentoBase.IsReadOnly = False
				schema.Columns.Add(colvarFk_VencimentoBase)

				' Position 1, a nullable DateTime. When it is null, the DeletedOn property reports
				' 1 January 1900 instead, so code that checks whether a value is stored must use
				' DeletedOnHasValue.
				Dim colvarDeletedOn As New TableSchema.TableColumn(schema)
				colvarDeletedOn.ColumnName = "DeletedOn"
				colvarDeletedOn.DataType = DbType.DateTime
				colvarDeletedOn.MaxLength = 0
				colvarDeletedOn.AutoIncrement = False
				colvarDeletedOn.IsNullable = True
				colvarDeletedOn.IsPrimaryKey = False
				colvarDeletedOn.IsForeignKey = False
				colvarDeletedOn.IsReadOnly = False
				schema.Columns.Add(colvarDeletedOn)

				' Position 2. MesDoRetroativo, AnoDoRetroativo and IndiceMesRetroativo are
				' nullable Int32 columns with no range set here, so any Integer a caller assigns
				' is accepted, including 0 or 13.
				Dim colvarMesDoRetroativo As New TableSchema.TableColumn(schema)
				colvarMesDoRetroativo.ColumnName = "MesDoRetroativo"
				colvarMesDoRetroativo.DataType = DbType.Int32
				colvarMesDoRetroativo.MaxLength = 0
				colvarMesDoRetroativo.AutoIncrement = False
				colvarMesDoRetroativo.IsNullable = True
				colvarMesDoRetroativo.IsPrimaryKey = False
				colvarMesDoRetroativo.IsForeignKey = False
				colvarMesDoRetroativo.IsReadOnly = False
				schema.Columns.Add(colvarMesDoRetroativo)

				' Position 3. This is the only column that is both the primary key and not
				' nullable, and the only one flagged AutoIncrement. That is why its property,
				' unlike the others, reads a plain Integer with no null fallback and has no
				' HasValue companion.
				Dim colvarPk_VencimentoBaseRetroativoAA As New TableSchema.TableColumn(schema)
				colvarPk_VencimentoBaseRetroativoAA.ColumnName = "PK_VencimentoBaseRetroativoAA"
				colvarPk_VencimentoBaseRetroativoAA.DataType = DbType.Int32
				colvarPk_VencimentoBaseRetroativoAA.MaxLength = 0
				colvarPk_VencimentoBaseRetroativoAA.AutoIncrement = True
				colvarPk_VencimentoBaseRetroativoAA.IsNullable = False
				colvarPk_VencimentoBaseRetroativoAA.IsPrimaryKey = True
				colvarPk_VencimentoBaseRetroativoAA.IsForeignKey = False
				colvarPk_VencimentoBaseRetroativoAA.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentoBaseRetroativoAA)

				Dim colvarAnoDoRetroativo As New TableSchema.TableColumn(schema)
				colvarAnoDoRetroativo.ColumnName = "AnoDoRetroativo"
				colvarAnoDoRetroativo.DataType = DbType.Int32
				colvarAnoDoRetroativo.MaxLength = 0
				colvarAnoDoRetroativo.AutoIncrement = False
				colvarAnoDoRetroativo.IsNullable = True
				colvarAnoDoRetroativo.IsPrimaryKey = False
				colvarAnoDoRetroativo.IsForeignKey = False
				colvarAnoDoRetroativo.IsReadOnly = False
				schema.Columns.Add(colvarAnoDoRetroativo)

				Dim colvarIndiceMesRetroativo As New TableSchema.TableColumn(schema)
				colvarIndiceMesRetroativo.ColumnName = "IndiceMesRetroativo"
				colvarIndiceMesRetroativo.DataType = DbType.Int32
				colvarIndiceMesRetroativo.MaxLength = 0
				colvarIndiceMesRetroativo.AutoIncrement = False
				colvarIndiceMesRetroativo.IsNullable = True
				colvarIndiceMesRetroativo.IsPrimaryKey = False
				colvarIndiceMesRetroativo.IsForeignKey = False
				colvarIndiceMesRetroativo.IsReadOnly = False
				schema.Columns.Add(colvarIndiceMesRetroativo)

				' Position 6. The money and day-count columns at positions 6 to 9, 14 and 15 are
				' Double rather than Decimal, so sums carry binary rounding. For example, 0.1 +
				' 0.2 stored here is not exactly 0.3, and equality tests on these values can fail
				' by a tiny margin.
				Dim colvarVencRecebidoMesRetroativo As New TableSchema.TableColumn(schema)
				colvarVencRecebidoMesRetroativo.ColumnName = "VencRecebidoMesRetroativo"
				colvarVencRecebidoMesRetroativo.DataType = DbType.Double
				colvarVencRecebidoMesRetroativo.MaxLength = 0
				colvarVencRecebidoMesRetroativo.AutoIncrement = False
				colvarVencRecebidoMesRetroativo.IsNullable = True
				colvarVencRecebidoMesRetroativo.IsPrimaryKey = False
				colvarVencRecebidoMesRetroativo.IsForeignKey = False
				colvarVencRecebidoMesRetroativo.IsReadOnly = False
				schema.Columns.Add(colvarVencRecebidoMesRetroativo)

				Dim colvarVencimentoBaseAtual As New TableSchema.TableColumn(schema)
				colvarVencimentoBaseAtual.ColumnName = "VencimentoBaseAtual"
				colvarVencimentoBaseAtual.DataType = DbType.Double
				colvarVencimentoBaseAtual.MaxLength = 0
				colvarVencimentoBaseAtual.AutoIncrement = False
				colvarVencimentoBaseAtual.IsNullable = True
				colvarVencimentoBaseAtual.IsPrimaryKey = False
				colvarVencimentoBaseAtual.IsForeignKey = False
				colvarVencimentoBaseAtual.IsReadOnly = False
				schema.Columns.Add(colvarVencimentoBaseAtual)

				Dim colvarNumeroDiasVenc As New TableSchema.TableColumn(schema)
				colvarNumeroDiasVenc.ColumnName = "NumeroDiasVenc"
				colvarNumeroDiasVenc.DataType = DbType.Double
				colvarNumeroDiasVenc.MaxLength = 0
				colvarNumeroDiasVenc.AutoIncrement = False
				colvarNumeroDiasVenc.IsNullable = True
				colvarNumeroDiasVenc.IsPrimaryKey = False
				colvarNumeroDiasVenc.IsForeignKey = False
				colvarNumeroDiasVenc.IsReadOnly = False
				schema.Columns.Add(colvarNumeroDiasVenc)

				Dim colvarValorRetroativo As New TableSchema.TableColumn(schema)
				colvarValorRetroativo.ColumnName = "ValorRetroativo"
				colvarValorRetroativo.DataType = DbType.Double
				colvarValorRetroativo.MaxLength = 0
				colvarValorRetroativo.AutoIncrement = False
				colvarValorRetroativo.IsNullable = True
				colvarValorRetroativo.IsPrimaryKey = False
				colvarValorRetroativo.IsForeignKey = False
				colvarValorRetroativo.IsReadOnly = False
				schema.Columns.Add(colvarValorRetroativo)

				' Position 10. The Boolean columns at positions 10 to 13 and 16 are all nullable,
				' yet their properties fold null to False. A stored False and a missing value
				' therefore look alike unless the matching HasValue property is checked.
				Dim colvarSubFerias As New TableSchema.TableColumn(schema)
				colvarSubFerias.ColumnName = "SubFerias"
				colvarSubFerias.DataType = DbType.Boolean
				colvarSubFerias.MaxLength = 0
				colvarSubFerias.AutoIncrement = False
				colvarSubFerias.IsNullable = True
				colvarSubFerias.IsPrimaryKey = False
				colvarSubFerias.IsForeignKey = False
				colvarSubFerias.IsReadOnly = False
				schema.Columns.Add(colvarSubFerias)

				Dim colvarSubNatal As New TableSchema.TableColumn(schema)
				colvarSubNatal.ColumnName = "SubNatal"
				colvarSubNatal.DataType = DbType.Boolean
				colvarSubNatal.MaxLength = 0
				colvarSubNatal.AutoIncrement = False
				colvarSubNatal.IsNullable = True
				colvarSubNatal.IsPrimaryKey = False
				colvarSubNatal.IsForeignKey = False
				colvarSubNatal.IsReadOnly = False
				schema.Columns.Add(colvarSubNatal)

				Dim colvarRegistoManual As New TableSchema.TableColumn(schema)
				colvarRegistoManual.ColumnName = "RegistoManual"
				colvarRegistoManual.DataType = DbType.Boolean
				colvarRegistoManual.MaxLength = 0
				colvarRegistoManual.AutoIncrement = False
				colvarRegistoManual.IsNullable = True
				colvarRegistoManual.IsPrimaryKey = False
				colvarRegistoManual.IsForeignKey = False
				colvarRegistoManual.IsReadOnly = False
				schema.Columns.Add(colvarRegistoManual)

				Dim colvarAlteracaoManual As New TableSchema.TableColumn(schema)
				colvarAlteracaoManual.ColumnName = "AlteracaoManual"
				colvarAlteracaoManual.DataType = DbType.Boolean
				colvarAlteracaoManual.MaxLength = 0
				colvarAlteracaoManual.AutoIncrement = False
				colvarAlteracaoManual.IsNullable = True
				colvarAlteracaoManual.IsPrimaryKey = False
				colvarAlteracaoManual.IsForeignKey = False
				colvarAlteracaoManual.IsReadOnly = False
				schema.Columns.Add(colvarAlteracaoManual)

				Dim colvarNumDiasGreve As New TableSchema.TableColumn(schema)
				colvarNumDiasGreve.ColumnName = "NumDiasGreve"
				colvarNumDiasGreve.DataType = DbType.Double
				colvarNumDiasGreve.MaxLength = 0
				colvarNumDiasGreve.AutoIncrement = False
				colvarNumDiasGreve.IsNullable = True
				colvarNumDiasGreve.IsPrimaryKey = False
				colvarNumDiasGreve.IsForeignKey = False
				colvarNumDiasGreve.IsReadOnly = False
				schema.Columns.Add(colvarNumDiasGreve)

				Dim colvarNumTemposHorasGreve As New TableSchema.TableColumn(schema)
				colvarNumTemposHorasGreve.ColumnName = "NumTemposHorasGreve"
				colvarNumTemposHorasGreve.DataType = DbType.Double
				colvarNumTemposHorasGreve.MaxLength = 0
				colvarNumTemposHorasGreve.AutoIncrement = False
				colvarNumTemposHorasGreve.IsNullable = True
				colvarNumTemposHorasGreve.IsPrimaryKey = False
				colvarNumTemposHorasGreve.IsForeignKey = False
				colvarNumTemposHorasGreve.IsReadOnly = False
				schema.Columns.Add(colvarNumTemposHorasGreve)

				Dim colvarMudouSSCGA As New TableSchema.TableColumn(schema)
				colvarMudouSSCGA.ColumnName = "MudouSSCGA"
				colvarMudouSSCGA.DataType = DbType.Boolean
				colvarMudouSSCGA.MaxLength = 0
				colvarMudouSSCGA.AutoIncrement = False
				colvarMudouSSCGA.IsNullable = True
				colvarMudouSSCGA.IsPrimaryKey = False
				colvarMudouSSCGA.IsForeignKey = False
				colvarMudouSSCGA.IsReadOnly = False
				schema.Columns.Add(colvarMudouSSCGA)

				' Position 17. HorarioIncompleto and DeletedBy at position 18 are the only String
				' columns. Their properties pass the stored value straight through, so a null
				' column comes back as Nothing and no HasValue property exists for them.
				Dim colvarHorarioIncompleto As New TableSchema.TableColumn(schema)
				colvarHorarioIncompleto.ColumnName = "HorarioIncompleto"
				colvarHorarioIncompleto.DataType = DbType.String
				colvarHorarioIncompleto.MaxLength = 0
				colvarHorarioIncompleto.AutoIncrement = False
				colvarHorarioIncompleto.IsNullable = True
				colvarHorarioIncompleto.IsPrimaryKey = False
				colvarHorarioIncompleto.IsForeignKey = False
				colvarHorarioIncompleto.IsReadOnly = False
				schema.Columns.Add(colvarHorarioIncompleto)

				Dim colvarDeletedBy As New TableSchema.TableColumn(schema)
				colvarDeletedBy.ColumnName = "DeletedBy"
				colvarDeletedBy.DataType = DbType.String
				colvarDeletedBy.MaxLength = 0
				colvarDeletedBy.AutoIncrement = False
				colvarDeletedBy.IsNullable = True
				colvarDeletedBy.IsPrimaryKey = False
				colvarDeletedBy.IsForeignKey = False
				colvarDeletedBy.IsReadOnly = False
				schema.Columns.Add(colvarDeletedBy)

				' BaseSchema is assigned before registration with the provider. Once it is set,
				' the Nothing check in the Schema property stops triggering SetSQLProps, and the
				' column objects above become shared by every instance and every query.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosBaseRetroactivosAA", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a new Query over the shared schema. Going through Schema rather than
		''' BaseSchema means the schema is built on demand if no instance has been created yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute is spelled Fk_VencimentoBase, as the property is, while the database
		''' column is FK_VencimentoBase. Since the getter returns 0 for null, XmlSerializer writes 0
		''' for a row with no stored value, and a round trip through XML turns null into 0.
		''' </summary>
		<XmlAttribute("Fk_VencimentoBase")> _
		Public Property Fk_VencimentoBase() As Integer
			Get
				' Read as Nullable so a database null does not fail the conversion. Null is then
				' mapped to 0 below, which makes it indistinguishable from a stored 0 through this
				' property alone.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_VencimentoBase)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_VencimentoBase, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps these flags out of serialized output. Only the value properties travel,
		''' which is why null does not survive an XML round trip.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_VencimentoBaseHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_VencimentoBase) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Reading the current value first lets the True branch act only when the column is
				' null. An existing value is never overwritten by setting HasValue to True. For
				' example, if the column holds 42, setting True leaves it at 42.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_VencimentoBase)
				If Not value Then
					' Setting HasValue to False clears the column to null. Afterwards the getter
					' of Fk_VencimentoBase returns 0 and this flag reads False.
					SetColumnValue(Columns.Fk_VencimentoBase, Nothing)
				ElseIf columnValue Is Nothing Then
					' Turning a null column on writes 0. For example, with FK_VencimentoBase null,
					' setting True makes both the value getter and the stored value 0, and this
					' flag now reads True.
					SetColumnValue(Columns.Fk_VencimentoBase, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null DeletedOn is reported as 1 January 1900, not DateTime.MinValue. Callers comparing
		''' dates must treat that date as "no value" or use DeletedOnHasValue.
		''' </summary>
		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DeletedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					' The same 1900 sentinel is written when a null DeletedOn is switched on. The
					' getter then returns an identical value whether the column was set this way
					' or truly holds that date.
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Month values are stored as given, with no check that they fall between 1 and 12. A null
		''' column reads as 0.
		''' </summary>
		<XmlAttribute("MesDoRetroativo")> _
		Public Property MesDoRetroativo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.MesDoRetroativo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.MesDoRetroativo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MesDoRetroativoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.MesDoRetroativo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule as the other HasValue setters: False stores null, True stores 0 only
				' when the column is currently null, and True on an existing value such as 7
				' leaves 7 in place.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.MesDoRetroativo)
				If Not value Then
					SetColumnValue(Columns.MesDoRetroativo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MesDoRetroativo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a plain Integer because the column is declared non-nullable. There is no 0
		''' fallback branch and no HasValue property for this column.
		''' </summary>
		<XmlAttribute("Pk_VencimentoBaseRetroativoAA")> _
		Public Property Pk_VencimentoBaseRetroativoAA() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentoBaseRetroativoAA)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentoBaseRetroativoAA, value)
			End Set
		End Property

		''' <summary>
		''' Year values are not validated. Null reads as 0, so a year of 0 here usually means
		''' nothing is stored, which AnoDoRetroativoHasValue confirms.
		''' </summary>
		<XmlAttribute("AnoDoRetroativo")> _
		Public Property AnoDoRetroativo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoDoRetroativo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoDoRetroativo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoDoRetroativoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoDoRetroativo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read before branching so that switching the flag on never
				' replaces a real year. Only a null year becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoDoRetroativo)
				If Not value Then
					SetColumnValue(Columns.AnoDoRetroativo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoDoRetroativo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. Because 0 may also be a real stored index, IndiceMesRetroativoHasValue
		''' is the only way to tell the two apart.
		''' </summary>
		<XmlAttribute("IndiceMesRetroativo")> _
		Public Property IndiceMesRetroativo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IndiceMesRetroativo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IndiceMesRetroativo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IndiceMesRetroativoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IndiceMesRetroativo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IndiceMesRetroativo)
				If Not value Then
					SetColumnValue(Columns.IndiceMesRetroativo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IndiceMesRetroativo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double value. Null reads as 0.0, so totals built by summing this property across rows
		''' silently count missing months as zero.
		''' </summary>
		<XmlAttribute("VencRecebidoMesRetroativo")> _
		Public Property VencRecebidoMesRetroativo() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencRecebidoMesRetroativo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.VencRecebidoMesRetroativo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property VencRecebidoMesRetroativoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.VencRecebidoMesRetroativo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears to null. True changes only a null column, writing 0.0, and an
				' existing amount such as 1250.5 is kept.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencRecebidoMesRetroativo)
				If Not value Then
					SetColumnValue(Columns.VencRecebidoMesRetroativo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.VencRecebidoMesRetroativo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same nullable-Double pattern as VencRecebidoMesRetroativo, with null reported as 0.0.
		''' </summary>
		<XmlAttribute("VencimentoBaseAtual")> _
		Public Property VencimentoBaseAtual() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoBaseAtual)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.VencimentoBaseAtual, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property VencimentoBaseAtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoBaseAtual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoBaseAtual)
				If Not value Then
					SetColumnValue(Columns.VencimentoBaseAtual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.VencimentoBaseAtual, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A day count kept as Double, so fractional values such as 15.5 are stored as given. Null
		''' reads as 0.
		''' </summary>
		<XmlAttribute("NumeroDiasVenc")> _
		Public Property NumeroDiasVenc() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumeroDiasVenc)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.NumeroDiasVenc, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroDiasVencHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.NumeroDiasVenc) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumeroDiasVenc)
				If Not value Then
					SetColumnValue(Columns.NumeroDiasVenc, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroDiasVenc, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0.0. A computed amount of exactly zero and a missing amount look the same
		''' unless ValorRetroativoHasValue is checked.
		''' </summary>
		<XmlAttribute("ValorRetroativo")> _
		Public Property ValorRetroativo() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorRetroativo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorRetroativo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorRetroativoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorRetroativo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorRetroativo)
				If Not value Then
					SetColumnValue(Columns.ValorRetroativo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorRetroativo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as False. A Boolean column switched on through SubFeriasHasValue stores
		''' False, not True, so enabling the flag alone never marks the row as True.
		''' </summary>
		<XmlAttribute("SubFerias")> _
		Public Property SubFerias() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SubFerias)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SubFerias, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property SubFeriasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SubFerias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears to null, and True writes False only when the column is currently
				' null. An existing True is left alone.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SubFerias)
				If Not value Then
					SetColumnValue(Columns.SubFerias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SubFerias, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Same nullable-Boolean pattern as SubFerias: null reads as False.
		''' </summary>
		<XmlAttribute("SubNatal")> _
		Public Property SubNatal() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SubNatal)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SubNatal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property SubNatalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SubNatal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SubNatal)
				If Not value Then
					SetColumnValue(Columns.SubNatal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SubNatal, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as False, so rows that never had this column written behave as False to any
		''' caller using this property.
		''' </summary>
		<XmlAttribute("RegistoManual")> _
		Public Property RegistoManual() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RegistoManual, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RegistoManualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				If Not value Then
					SetColumnValue(Columns.RegistoManual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RegistoManual, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Same pattern: null reads as False, and AlteracaoManualHasValue distinguishes a stored
		''' False from null.
		''' </summary>
		<XmlAttribute("AlteracaoManual")> _
		Public Property AlteracaoManual() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlteracaoManual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AlteracaoManual, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AlteracaoManualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AlteracaoManual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlteracaoManual)
				If Not value Then
					SetColumnValue(Columns.AlteracaoManual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AlteracaoManual, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A Double count, so partial days such as 0.5 can be stored. Null reads as 0.
		''' </summary>
		<XmlAttribute("NumDiasGreve")> _
		Public Property NumDiasGreve() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumDiasGreve)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.NumDiasGreve, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumDiasGreveHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.NumDiasGreve) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumDiasGreve)
				If Not value Then
					SetColumnValue(Columns.NumDiasGreve, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumDiasGreve, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same nullable-Double pattern as NumDiasGreve, with null read as 0.
		''' </summary>
		<XmlAttribute("NumTemposHorasGreve")> _
		Public Property NumTemposHorasGreve() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumTemposHorasGreve)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.NumTemposHorasGreve, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumTemposHorasGreveHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.NumTemposHorasGreve) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumTemposHorasGreve)
				If Not value Then
					SetColumnValue(Columns.NumTemposHorasGreve, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumTemposHorasGreve, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Position 16, the last Boolean column. Null reads as False.
		''' </summary>
		<XmlAttribute("MudouSSCGA")> _
		Public Property MudouSSCGA() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MudouSSCGA)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MudouSSCGA, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MudouSSCGAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MudouSSCGA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Enabling the flag on a null column stores False. Disabling it stores null
				' whatever the column held before.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MudouSSCGA)
				If Not value Then
					SetColumnValue(Columns.MudouSSCGA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MudouSSCGA, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Passes the stored string through unchanged, so callers must handle Nothing for a null
		''' column. There is no fallback to an empty string.
		''' </summary>
		<XmlAttribute("HorarioIncompleto")> _
		Public Property HorarioIncompleto() As String
			Get
				Return GetColumnValue(Of String)(Columns.HorarioIncompleto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HorarioIncompleto, value)
			End Set
		End Property

		''' <summary>
		''' Like HorarioIncompleto, this returns Nothing when the column is null, with no default
		''' substituted.
		''' </summary>
		<XmlAttribute("DeletedBy")> _
		Public Property DeletedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.DeletedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBy, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed accessor reads Schema.Columns by position, not by name. This one depends on
		''' FK_VencimentoBase being added first in GetTableSchema, and going through Schema builds
		''' the table if needed.
		''' </summary>
		Public Shared ReadOnly Property Fk_VencimentoBaseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property MesDoRetroativoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_VencimentoBaseRetroativoAAColumn() As TableSchema.TableColumn
			Get
				' Position 3 must stay the key column. Moving the PK_VencimentoBaseRetroativoAA
				' block in GetTableSchema would make this accessor return a different column with
				' no error.
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property AnoDoRetroativoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property IndiceMesRetroativoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property VencRecebidoMesRetroativoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property VencimentoBaseAtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroDiasVencColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property ValorRetroativoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property SubFeriasColumn() As TableSchema.TableColumn
			Get
				' Positions 10 through 13 are the four Boolean columns added consecutively after
				' ValorRetroativo.
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property SubNatalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property RegistoManualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property AlteracaoManualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property NumDiasGreveColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property NumTemposHorasGreveColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property MudouSSCGAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property HorarioIncompletoColumn() As TableSchema.TableColumn
			Get
				' Positions 17 and 18 are the two string columns, added last. Any column added
				' later in GetTableSchema would take position 19 and need its own accessor.
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column-name strings passed to GetColumnValue, SetColumnValue and LoadByParam.
		''' Each value must match the ColumnName given in GetTableSchema exactly. For example,
		''' Pk_VencimentoBaseRetroativoAA holds "PK_VencimentoBaseRetroativoAA", and
		''' Fk_VencimentoBase holds "FK_VencimentoBase", following the database spelling rather than
		''' the property spelling.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Fk_VencimentoBase As String = "FK_VencimentoBase"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared MesDoRetroativo As String = "MesDoRetroativo"
			Public Shared Pk_VencimentoBaseRetroativoAA As String = "PK_VencimentoBaseRetroativoAA"
			Public Shared AnoDoRetroativo As String = "AnoDoRetroativo"
			Public Shared IndiceMesRetroativo As String = "IndiceMesRetroativo"
			Public Shared VencRecebidoMesRetroativo As String = "VencRecebidoMesRetroativo"
			Public Shared VencimentoBaseAtual As String = "VencimentoBaseAtual"
			Public Shared NumeroDiasVenc As String = "NumeroDiasVenc"
			Public Shared ValorRetroativo As String = "ValorRetroativo"
			Public Shared SubFerias As String = "SubFerias"
			Public Shared SubNatal As String = "SubNatal"
			Public Shared RegistoManual As String = "RegistoManual"
			Public Shared AlteracaoManual As String = "AlteracaoManual"
			Public Shared NumDiasGreve As String = "NumDiasGreve"
			Public Shared NumTemposHorasGreve As String = "NumTemposHorasGreve"
			Public Shared MudouSSCGA As String = "MudouSSCGA"
			Public Shared HorarioIncompleto As String = "HorarioIncompleto"
			Public Shared DeletedBy As String = "DeletedBy"
		End Structure
#End Region
	End Class
End Namespace
