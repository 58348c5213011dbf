Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_DescritorMetaTempoLetivo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DescritorMetaTempoLetivo
		Inherits ActiveRecord(Of DescritorMetaTempoLetivo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema before defaults and MarkNew, since both work against the table
		''' description.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False no defaults are applied at all. When True,
		''' ForceDefaults replaces InitSetDefaults. The record is flagged as new either way.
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
		''' Loads an existing row by its key after defaults are set. It does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a column name and value, for example New
		''' DescritorMetaTempoLetivo(Columns.HoraInicio, "08:30"). The name should come from
		''' Columns.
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
		''' Builds the schema on first read, so shared members such as CreateQuery and the typed
		''' columns work without an instance.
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
		''' Runs its body only while IsSchemaInitialized is False. It then publishes the table
		''' through BaseSchema and registers it under its table name with the same provider string
		''' used for GetInstance.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_DescritorMetaTempoLetivo", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The five columns are added in the order the typed column properties index them,
				' 0 through 4. Changing the order breaks those properties silently.
				Dim colvarPk_DescritorMetaTempoLetivo As New TableSchema.TableColumn(schema)
				colvarPk_DescritorMetaTempoLetivo.ColumnName = "PK_DescritorMetaTempoLetivo"
				colvarPk_DescritorMetaTempoLetivo.DataType = DbType.Int32
				colvarPk_DescritorMetaTempoLetivo.MaxLength = 0
				colvarPk_DescritorMetaTempoLetivo.AutoIncrement = True
				colvarPk_DescritorMetaTempoLetivo.IsNullable = False
				colvarPk_DescritorMetaTempoLetivo.IsPrimaryKey = True
				colvarPk_DescritorMetaTempoLetivo.IsForeignKey = False
				colvarPk_DescritorMetaTempoLetivo.IsReadOnly = False
				schema.Columns.Add(colvarPk_DescritorMetaTempoLetivo)

				Dim colvarFk_DescritorMetaDia As New TableSchema.TableColumn(schema)
				colvarFk_DescritorMetaDia.ColumnName = "FK_DescritorMetaDia"
				colvarFk_DescritorMetaDia.DataType = DbType.Int32
				colvarFk_DescritorMetaDia.MaxLength = 0
				colvarFk_DescritorMetaDia.AutoIncrement = False
				colvarFk_DescritorMetaDia.IsNullable = True
				colvarFk_DescritorMetaDia.IsPrimaryKey = False
				colvarFk_DescritorMetaDia.IsForeignKey = False
				colvarFk_DescritorMetaDia.IsReadOnly = False
				schema.Columns.Add(colvarFk_DescritorMetaDia)

				' HoraInicio and HoraTermo are plain nullable strings. No time format is enforced
				' in this code, and their properties return the stored value without any null
				' mapping.
				Dim colvarHoraInicio As New TableSchema.TableColumn(schema)
				colvarHoraInicio.ColumnName = "HoraInicio"
				colvarHoraInicio.DataType = DbType.String
				colvarHoraInicio.MaxLength = 0
				colvarHoraInicio.AutoIncrement = False
				colvarHoraInicio.IsNullable = True
				colvarHoraInicio.IsPrimaryKey = False
				colvarHoraInicio.IsForeignKey = False
				colvarHoraInicio.IsReadOnly = False
				schema.Columns.Add(colvarHoraInicio)

				Dim colvarHoraTermo As New TableSchema.TableColumn(schema)
				colvarHoraTermo.ColumnName = "HoraTermo"
				colvarHoraTermo.DataType = DbType.String
				colvarHoraTermo.MaxLength = 0
				colvarHoraTermo.AutoIncrement = False
				colvarHoraTermo.IsNullable = True
				colvarHoraTermo.IsPrimaryKey = False
				colvarHoraTermo.IsForeignKey = False
				colvarHoraTermo.IsReadOnly = False
				schema.Columns.Add(colvarHoraTermo)

				Dim colvarAtivo As New TableSchema.TableColumn(schema)
				colvarAtivo.ColumnName = "Ativo"
				colvarAtivo.DataType = DbType.Boolean
				colvarAtivo.MaxLength = 0
				colvarAtivo.AutoIncrement = False
				colvarAtivo.IsNullable = True
				colvarAtivo.IsPrimaryKey = False
				colvarAtivo.IsForeignKey = False
				colvarAtivo.IsReadOnly = False
				schema.Columns.Add(colvarAtivo)

				' After this assignment Schema returns BaseSchema directly without rebuilding.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_DescritorMetaTempoLetivo", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Plain Integer read with no null check, which fits the non-nullable auto-increment
		''' column.
		''' </summary>
		<XmlAttribute("Pk_DescritorMetaTempoLetivo")> _
		Public Property Pk_DescritorMetaTempoLetivo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_DescritorMetaTempoLetivo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DescritorMetaTempoLetivo, value)
			End Set
		End Property

		<XmlAttribute("Fk_DescritorMetaDia")> _
		Public Property Fk_DescritorMetaDia() As Integer
			Get
				' A NULL reference reads as 0. Use Fk_DescritorMetaDiaHasValue to distinguish it
				' from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DescritorMetaDia)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_DescritorMetaDia, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML. Setting False writes NULL. Setting True writes 0 only when the
		''' column is NULL, so an existing value such as 12 is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DescritorMetaDiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DescritorMetaDia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DescritorMetaDia)
				If Not value Then
					SetColumnValue(Columns.Fk_DescritorMetaDia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_DescritorMetaDia, 0)
				End If
			End Set
		End Property

		<XmlAttribute("HoraInicio")> _
		Public Property HoraInicio() As String
			Get
				' Unlike the numeric and boolean columns, there is no HasValue companion. Whatever
				' GetColumnValue yields for the column is returned as is.
				Return GetColumnValue(Of String)(Columns.HoraInicio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraInicio, value)
			End Set
		End Property

		<XmlAttribute("HoraTermo")> _
		Public Property HoraTermo() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraTermo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraTermo, value)
			End Set
		End Property

		<XmlAttribute("Ativo")> _
		Public Property Ativo() As Boolean
			Get
				' NULL reads as False, identical to a stored False. AtivoHasValue tells them
				' apart.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Ativo, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL Ativo stores False rather than True. It only guarantees the
		''' column is no longer NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property AtivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativo)
				If Not value Then
					SetColumnValue(Columns.Ativo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ativo, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the key column. Each following property uses the next index in
		''' GetTableSchema's insertion order.
		''' </summary>
		Public Shared ReadOnly Property Pk_DescritorMetaTempoLetivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DescritorMetaDiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Ativo was added last, so it sits at index 4.
		''' </summary>
		Public Shared ReadOnly Property AtivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name strings used by every accessor, each matching a ColumnName in
		''' GetTableSchema. The field x satisfies the Visual Basic rule that a structure needs an
		''' instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_DescritorMetaTempoLetivo As String = "PK_DescritorMetaTempoLetivo"
			Public Shared Fk_DescritorMetaDia As String = "FK_DescritorMetaDia"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
			Public Shared Ativo As String = "Ativo"
		End Structure
#End Region
	End Class
End Namespace
