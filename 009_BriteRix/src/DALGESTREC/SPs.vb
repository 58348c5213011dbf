' Builds SubSonic StoredProcedure objects for database procedures, one Shared factory function per
' procedure, each bound to the data provider registered as "SubSonicProviderGestRec". Every
' function creates the procedure by name, attaches its arguments as typed command parameters and
' returns it without running it. The caller then executes it, reads any rows and, where one is
' registered, reads an output parameter. Nothing is kept between calls, so each call yields a
' fresh command. In most pairs the function whose procedure name ends in _u binds some text
' arguments as DbType.String where its partner uses DbType.AnsiString.
Imports System
Imports SubSonic
Imports SubSonic.Utilities
Imports System.Data

Namespace DALGESTREC
    ''' <summary>
    ''' Has only Shared functions and no fields, so it is never instantiated and no data held here
    ''' is shared between calls.
    ''' </summary>
    Public Class SPs
        '''<summary>
        '''Provides a strongly typed call to BackupGestRec
        '''</summary>
        Public Shared Function BackupGestRec(ByVal Path As String) As StoredProcedure
            ' The provider name must match a provider configured for SubSonic. Every wrapper
            ' repeats the same literal, so renaming the provider means editing each of them. "dbo"
            ' is passed as the schema for the procedure.
            Dim sp As New StoredProcedure("BackupGestRec", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            ' The literal "@Path" decides which procedure parameter receives the value, not the VB
            ' argument name. DbType.AnsiString sends it as non-Unicode text.
            sp.Command.AddParameter("@Path", Path, DbType.AnsiString, Nothing, Nothing)
            ' Nothing has touched the database yet; the work happens only when the caller executes
            ' the returned object.
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_AddToSourceControl
        '''</summary>
        Public Shared Function Dt_Addtosourcecontrol(ByVal vchSourceSafeINI As String, ByVal vchProjectName As String, ByVal vchComment As String, ByVal vchLoginName As String, ByVal vchPassword As String) As StoredProcedure
            ' All five arguments are text bound as DbType.AnsiString, which is what separates this
            ' wrapper from Dt_Addtosourcecontrol_U.
            Dim sp As New StoredProcedure("dt_addtosourcecontrol", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            sp.Command.AddParameter("@vchSourceSafeINI", vchSourceSafeINI, DbType.AnsiString, Nothing, Nothing)
            sp.Command.AddParameter("@vchProjectName", vchProjectName, DbType.AnsiString, Nothing, Nothing)
            sp.Command.AddParameter("@vchComment", vchComment, DbType.AnsiString, Nothing, Nothing)
            sp.Command.AddParameter("@vchLoginName", vchLoginName, DbType.AnsiString, Nothing, Nothing)
            sp.Command.AddParameter("@vchPassword", vchPassword, DbType.AnsiString, Nothing, Nothing)
            ' Returned unexecuted, like every wrapper here, so the caller chooses how to run it.
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_AddToSourceControl_u
        '''</summary>
        Public Shared Function Dt_Addtosourcecontrol_U(ByVal vchSourceSafeINI As String, ByVal vchProjectName As String, ByVal vchComment As String, ByVal vchLoginName As String, ByVal vchPassword As String) As StoredProcedure
            ' Takes the same five arguments as Dt_Addtosourcecontrol but targets
            ' dt_addtosourcecontrol_u.
            Dim sp As New StoredProcedure("dt_addtosourcecontrol_u", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            ' Each text argument here is DbType.String, so characters that the AnsiString partner
            ' might convert to the database's single-byte code page are sent as Unicode.
            sp.Command.AddParameter("@vchSourceSafeINI", vchSourceSafeINI, DbType.String, Nothing, Nothing)
            sp.Command.AddParameter("@vchProjectName", vchProjectName, DbType.String, Nothing, Nothing)
            sp.Command.AddParameter("@vchComment", vchComment, DbType.String, Nothing, Nothing)
            sp.Command.AddParameter("@vchLoginName", vchLoginName, DbType.String, Nothing, Nothing)
            sp.Command.AddParameter("@vchPassword", vchPassword, DbType.String, Nothing, Nothing)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_AddUserObject
        '''</summary>
        Public Shared Function Dt_Adduserobject() As StoredProcedure
            ' Adds no parameters, and unlike the wrappers that take arguments it passes an empty
            ' schema string instead of "dbo".
            Dim sp As New StoredProcedure("dt_adduserobject", DataService.GetInstance("SubSonicProviderGestRec"), "")
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_AddUserObject_vcs
        '''</summary>
        Public Shared Function Dt_Adduserobject_Vcs(ByVal vchProperty As String) As StoredProcedure
            ' The one text argument is bound as @vchProperty, non-Unicode.
            Dim sp As New StoredProcedure("dt_adduserobject_vcs", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            sp.Command.AddParameter("@vchProperty", vchProperty, DbType.AnsiString, Nothing, Nothing)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_CheckInObject
        '''</summary>
        Public Shared Function Dt_Checkinobject(ByVal chObjectType As String, ByVal vchObjectName As String, ByVal vchComment As String, ByVal vchLoginName As String, ByVal vchPassword As String, ByVal iVCSFlags As Nullable(Of Integer), ByVal iActionFlag As Nullable(Of Integer), ByVal txStream1 As String, ByVal txStream2 As String, ByVal txStream3 As String) As StoredProcedure
            ' Binds ten parameters: five strings, two nullable integers and three txStream
            ' strings, each under the literal name shown rather than the VB argument name.
            Dim sp As New StoredProcedure("dt_checkinobject", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            ' chObjectType uses DbType.AnsiStringFixedLength, so it is sent as fixed-length
            ' non-Unicode text. Every wrapper with this argument, _u or not, binds it the same
            ' way.
            sp.Command.AddParameter("@chObjectType", chObjectType, DbType.AnsiStringFixedLength, Nothing, Nothing)
            sp.Command.AddParameter("@vchObjectName", vchObjectName, DbType.AnsiString, Nothing, Nothing)
            sp.Command.AddParameter("@vchComment", vchComment, DbType.AnsiString, Nothing, Nothing)
            sp.Command.AddParameter("@vchLoginName", vchLoginName, DbType.AnsiString, Nothing, Nothing)
            sp.Command.AddParameter("@vchPassword", vchPassword, DbType.AnsiString, Nothing, Nothing)
            ' Nullable(Of Integer) lets a caller pass Nothing for the flags. Integer parameters
            ' pass the trailing values 0 and 10, while text parameters pass Nothing for both.
            sp.Command.AddParameter("@iVCSFlags", iVCSFlags, DbType.Int32, 0, 10)
            sp.Command.AddParameter("@iActionFlag", iActionFlag, DbType.Int32, 0, 10)
            ' txStream1 to txStream3 stay DbType.AnsiString here and in Dt_Checkinobject_U alike.
            sp.Command.AddParameter("@txStream1", txStream1, DbType.AnsiString, Nothing, Nothing)
            sp.Command.AddParameter("@txStream2", txStream2, DbType.AnsiString, Nothing, Nothing)
            sp.Command.AddParameter("@txStream3", txStream3, DbType.AnsiString, Nothing, Nothing)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_CheckInObject_u
        '''</summary>
        Public Shared Function Dt_Checkinobject_U(ByVal chObjectType As String, ByVal vchObjectName As String, ByVal vchComment As String, ByVal vchLoginName As String, ByVal vchPassword As String, ByVal iVCSFlags As Nullable(Of Integer), ByVal iActionFlag As Nullable(Of Integer), ByVal txStream1 As String, ByVal txStream2 As String, ByVal txStream3 As String) As StoredProcedure
            ' Same ten arguments as Dt_Checkinobject, aimed at dt_checkinobject_u.
            Dim sp As New StoredProcedure("dt_checkinobject_u", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            sp.Command.AddParameter("@chObjectType", chObjectType, DbType.AnsiStringFixedLength, Nothing, Nothing)
            ' From here the name, comment, login and password switch to DbType.String, while
            ' chObjectType stays fixed-length non-Unicode.
            sp.Command.AddParameter("@vchObjectName", vchObjectName, DbType.String, Nothing, Nothing)
            sp.Command.AddParameter("@vchComment", vchComment, DbType.String, Nothing, Nothing)
            sp.Command.AddParameter("@vchLoginName", vchLoginName, DbType.String, Nothing, Nothing)
            sp.Command.AddParameter("@vchPassword", vchPassword, DbType.String, Nothing, Nothing)
            sp.Command.AddParameter("@iVCSFlags", iVCSFlags, DbType.Int32, 0, 10)
            sp.Command.AddParameter("@iActionFlag", iActionFlag, DbType.Int32, 0, 10)
            ' The txStream parameters keep DbType.AnsiString even in this _u variant, so Unicode
            ' characters in them may be converted on the way to the database.
            sp.Command.AddParameter("@txStream1", txStream1, DbType.AnsiString, Nothing, Nothing)
            sp.Command.AddParameter("@txStream2", txStream2, DbType.AnsiString, Nothing, Nothing)
            sp.Command.AddParameter("@txStream3", txStream3, DbType.AnsiString, Nothing, Nothing)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_CheckOutObject
        '''</summary>
        Public Shared Function Dt_Checkoutobject(ByVal chObjectType As String, ByVal vchObjectName As String, ByVal vchComment As String, ByVal vchLoginName As String, ByVal vchPassword As String, ByVal iVCSFlags As Nullable(Of Integer), ByVal iActionFlag As Nullable(Of Integer)) As StoredProcedure
            ' Takes the first seven arguments of Dt_Checkinobject, without the txStream
            ' parameters.
            Dim sp As New StoredProcedure("dt_checkoutobject", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            sp.Command.AddParameter("@chObjectType", chObjectType, DbType.AnsiStringFixedLength, Nothing, Nothing)
            sp.Command.AddParameter("@vchObjectName", vchObjectName, DbType.AnsiString, Nothing, Nothing)
            sp.Command.AddParameter("@vchComment", vchComment, DbType.AnsiString, Nothing, Nothing)
            sp.Command.AddParameter("@vchLoginName", vchLoginName, DbType.AnsiString, Nothing, Nothing)
            sp.Command.AddParameter("@vchPassword", vchPassword, DbType.AnsiString, Nothing, Nothing)
            ' Both flag arguments are nullable integers bound as DbType.Int32, matching the
            ' check-in wrappers.
            sp.Command.AddParameter("@iVCSFlags", iVCSFlags, DbType.Int32, 0, 10)
            sp.Command.AddParameter("@iActionFlag", iActionFlag, DbType.Int32, 0, 10)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_CheckOutObject_u
        '''</summary>
        Public Shared Function Dt_Checkoutobject_U(ByVal chObjectType As String, ByVal vchObjectName As String, ByVal vchComment As String, ByVal vchLoginName As String, ByVal vchPassword As String, ByVal iVCSFlags As Nullable(Of Integer), ByVal iActionFlag As Nullable(Of Integer)) As StoredProcedure
            ' _u counterpart of Dt_Checkoutobject with the same seven arguments.
            Dim sp As New StoredProcedure("dt_checkoutobject_u", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            sp.Command.AddParameter("@chObjectType", chObjectType, DbType.AnsiStringFixedLength, Nothing, Nothing)
            ' Name, comment, login and password become DbType.String here; the two integer flags
            ' are unchanged.
            sp.Command.AddParameter("@vchObjectName", vchObjectName, DbType.String, Nothing, Nothing)
            sp.Command.AddParameter("@vchComment", vchComment, DbType.String, Nothing, Nothing)
            sp.Command.AddParameter("@vchLoginName", vchLoginName, DbType.String, Nothing, Nothing)
            sp.Command.AddParameter("@vchPassword", vchPassword, DbType.String, Nothing, Nothing)
            sp.Command.AddParameter("@iVCSFlags", iVCSFlags, DbType.Int32, 0, 10)
            sp.Command.AddParameter("@iActionFlag", iActionFlag, DbType.Int32, 0, 10)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_displayoaerror
        '''</summary>
        Public Shared Function Dt_Displayoaerror(ByVal iObject As Nullable(Of Integer), ByVal iresult As Nullable(Of Integer)) As StoredProcedure
            ' Both arguments are nullable integers, so this and Dt_Displayoaerror_U bind
            ' identically.
            Dim sp As New StoredProcedure("dt_displayoaerror", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            sp.Command.AddParameter("@iObject", iObject, DbType.Int32, 0, 10)
            sp.Command.AddParameter("@iresult", iresult, DbType.Int32, 0, 10)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_displayoaerror_u
        '''</summary>
        Public Shared Function Dt_Displayoaerror_U(ByVal iObject As Nullable(Of Integer), ByVal iresult As Nullable(Of Integer)) As StoredProcedure
            ' Parameter names and types match Dt_Displayoaerror exactly; only the target procedure
            ' name differs.
            Dim sp As New StoredProcedure("dt_displayoaerror_u", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            sp.Command.AddParameter("@iObject", iObject, DbType.Int32, 0, 10)
            sp.Command.AddParameter("@iresult", iresult, DbType.Int32, 0, 10)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_droppropertiesbyid
        '''</summary>
        Public Shared Function Dt_Droppropertiesbyid(ByVal id As Nullable(Of Integer), ByVal propertyX As String) As StoredProcedure
            ' Two inputs: a nullable id and a property name.
            Dim sp As New StoredProcedure("dt_droppropertiesbyid", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            sp.Command.AddParameter("@id", id, DbType.Int32, 0, 10)
            ' The VB argument propertyX is sent as @property, so the SQL name comes from the
            ' literal, not from the VB identifier.
            sp.Command.AddParameter("@property", propertyX, DbType.AnsiString, Nothing, Nothing)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_DropUserObjectByID
        '''</summary>
        Public Shared Function Dt_Dropuserobjectbyid(ByVal id As Nullable(Of Integer)) As StoredProcedure
            ' @id is the only parameter bound.
            Dim sp As New StoredProcedure("dt_dropuserobjectbyid", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            sp.Command.AddParameter("@id", id, DbType.Int32, 0, 10)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_GenerateAnsiName
        '''</summary>
        Public Shared Function Dt_Generateansiname(ByVal name As String) As StoredProcedure
            ' Only an output parameter is registered here, so the procedure's @name result has to
            ' be read back from the command after execution.
            Dim sp As New StoredProcedure("dt_generateansiname", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            ' AddOutputParameter registers @name as non-Unicode text without an input value.
            sp.Command.AddOutputParameter("@name", DbType.AnsiString, Nothing, Nothing)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_getobjwithprop
        '''</summary>
        Public Shared Function Dt_Getobjwithprop(ByVal propertyX As String, ByVal valueX As String) As StoredProcedure
            ' @property and @value are both bound as non-Unicode text.
            Dim sp As New StoredProcedure("dt_getobjwithprop", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            sp.Command.AddParameter("@property", propertyX, DbType.AnsiString, Nothing, Nothing)
            sp.Command.AddParameter("@value", valueX, DbType.AnsiString, Nothing, Nothing)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_getobjwithprop_u
        '''</summary>
        Public Shared Function Dt_Getobjwithprop_U(ByVal propertyX As String, ByVal uvalue As String) As StoredProcedure
            ' Differs from Dt_Getobjwithprop in the second parameter: it is named @uvalue and
            ' bound as DbType.String, while @property stays AnsiString.
            Dim sp As New StoredProcedure("dt_getobjwithprop_u", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            sp.Command.AddParameter("@property", propertyX, DbType.AnsiString, Nothing, Nothing)
            sp.Command.AddParameter("@uvalue", uvalue, DbType.String, Nothing, Nothing)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_GetPropertiesByID
        '''</summary>
        Public Shared Function Dt_Getpropertiesbyid(ByVal id As Nullable(Of Integer), ByVal propertyX As String) As StoredProcedure
            ' Binds @id and @property only.
            Dim sp As New StoredProcedure("dt_getpropertiesbyid", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            sp.Command.AddParameter("@id", id, DbType.Int32, 0, 10)
            sp.Command.AddParameter("@property", propertyX, DbType.AnsiString, Nothing, Nothing)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_GetPropertiesByID_u
        '''</summary>
        Public Shared Function Dt_Getpropertiesbyid_U(ByVal id As Nullable(Of Integer), ByVal propertyX As String) As StoredProcedure
            ' Binds the same names and types as Dt_Getpropertiesbyid, including AnsiString for
            ' @property; only the procedure name differs.
            Dim sp As New StoredProcedure("dt_getpropertiesbyid_u", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            sp.Command.AddParameter("@id", id, DbType.Int32, 0, 10)
            sp.Command.AddParameter("@property", propertyX, DbType.AnsiString, Nothing, Nothing)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_GetPropertiesByID_vcs
        '''</summary>
        Public Shared Function Dt_Getpropertiesbyid_Vcs(ByVal id As Nullable(Of Integer), ByVal propertyX As String, ByVal valueX As String) As StoredProcedure
            ' Registers @value as an output parameter, so its value comes back through the command
            ' once the caller has executed it.
            Dim sp As New StoredProcedure("dt_getpropertiesbyid_vcs", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            sp.Command.AddParameter("@id", id, DbType.Int32, 0, 10)
            sp.Command.AddParameter("@property", propertyX, DbType.AnsiString, Nothing, Nothing)
            ' The output @value is typed DbType.AnsiString; the _u partner types it DbType.String.
            sp.Command.AddOutputParameter("@value", DbType.AnsiString, Nothing, Nothing)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_GetPropertiesByID_vcs_u
        '''</summary>
        Public Shared Function Dt_Getpropertiesbyid_Vcs_U(ByVal id As Nullable(Of Integer), ByVal propertyX As String, ByVal valueX As String) As StoredProcedure
            ' Same as Dt_Getpropertiesbyid_Vcs except for the type of the output @value.
            Dim sp As New StoredProcedure("dt_getpropertiesbyid_vcs_u", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            sp.Command.AddParameter("@id", id, DbType.Int32, 0, 10)
            sp.Command.AddParameter("@property", propertyX, DbType.AnsiString, Nothing, Nothing)
            ' Read this output back after execution, as with the AnsiString variant.
            sp.Command.AddOutputParameter("@value", DbType.String, Nothing, Nothing)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_isundersourcecontrol
        '''</summary>
        Public Shared Function Dt_Isundersourcecontrol(ByVal vchLoginName As String, ByVal vchPassword As String, ByVal iWhoToo As Nullable(Of Integer)) As StoredProcedure
            ' Two text arguments plus a nullable integer. The text is non-Unicode here and
            ' DbType.String in the _u partner.
            Dim sp As New StoredProcedure("dt_isundersourcecontrol", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            sp.Command.AddParameter("@vchLoginName", vchLoginName, DbType.AnsiString, Nothing, Nothing)
            sp.Command.AddParameter("@vchPassword", vchPassword, DbType.AnsiString, Nothing, Nothing)
            ' iWhoToo follows the same Int32 binding, with the same trailing values, as the other
            ' integer parameters.
            sp.Command.AddParameter("@iWhoToo", iWhoToo, DbType.Int32, 0, 10)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_isundersourcecontrol_u
        '''</summary>
        Public Shared Function Dt_Isundersourcecontrol_U(ByVal vchLoginName As String, ByVal vchPassword As String, ByVal iWhoToo As Nullable(Of Integer)) As StoredProcedure
            ' _u counterpart of Dt_Isundersourcecontrol.
            Dim sp As New StoredProcedure("dt_isundersourcecontrol_u", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            ' Login and password become DbType.String; iWhoToo is bound unchanged.
            sp.Command.AddParameter("@vchLoginName", vchLoginName, DbType.String, Nothing, Nothing)
            sp.Command.AddParameter("@vchPassword", vchPassword, DbType.String, Nothing, Nothing)
            sp.Command.AddParameter("@iWhoToo", iWhoToo, DbType.Int32, 0, 10)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_RemoveFromSourceControl
        '''</summary>
        Public Shared Function Dt_Removefromsourcecontrol() As StoredProcedure
            ' No arguments and an empty schema string, like Dt_Adduserobject.
            Dim sp As New StoredProcedure("dt_removefromsourcecontrol", DataService.GetInstance("SubSonicProviderGestRec"), "")
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_setpropertybyid
        '''</summary>
        Public Shared Function Dt_Setpropertybyid(ByVal id As Nullable(Of Integer), ByVal propertyX As String, ByVal valueX As String, ByVal lvalue() As Byte) As StoredProcedure
            ' Four inputs: a nullable id, two text values and a byte array.
            Dim sp As New StoredProcedure("dt_setpropertybyid", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            sp.Command.AddParameter("@id", id, DbType.Int32, 0, 10)
            sp.Command.AddParameter("@property", propertyX, DbType.AnsiString, Nothing, Nothing)
            sp.Command.AddParameter("@value", valueX, DbType.AnsiString, Nothing, Nothing)
            ' The Byte() argument is bound as DbType.Binary, so its bytes go through without any
            ' text conversion.
            sp.Command.AddParameter("@lvalue", lvalue, DbType.Binary, Nothing, Nothing)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_setpropertybyid_u
        '''</summary>
        Public Shared Function Dt_Setpropertybyid_U(ByVal id As Nullable(Of Integer), ByVal propertyX As String, ByVal uvalue As String, ByVal lvalue() As Byte) As StoredProcedure
            ' _u counterpart of Dt_Setpropertybyid.
            Dim sp As New StoredProcedure("dt_setpropertybyid_u", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            sp.Command.AddParameter("@id", id, DbType.Int32, 0, 10)
            sp.Command.AddParameter("@property", propertyX, DbType.AnsiString, Nothing, Nothing)
            ' @uvalue replaces @value and is DbType.String; @property and @lvalue keep the same
            ' types as in Dt_Setpropertybyid.
            sp.Command.AddParameter("@uvalue", uvalue, DbType.String, Nothing, Nothing)
            sp.Command.AddParameter("@lvalue", lvalue, DbType.Binary, Nothing, Nothing)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_validateloginparams
        '''</summary>
        Public Shared Function Dt_Validateloginparams(ByVal vchLoginName As String, ByVal vchPassword As String) As StoredProcedure
            ' Both credentials are sent as non-Unicode text.
            Dim sp As New StoredProcedure("dt_validateloginparams", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            sp.Command.AddParameter("@vchLoginName", vchLoginName, DbType.AnsiString, Nothing, Nothing)
            sp.Command.AddParameter("@vchPassword", vchPassword, DbType.AnsiString, Nothing, Nothing)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_validateloginparams_u
        '''</summary>
        Public Shared Function Dt_Validateloginparams_U(ByVal vchLoginName As String, ByVal vchPassword As String) As StoredProcedure
            ' Same two arguments as Dt_Validateloginparams, bound as DbType.String.
            Dim sp As New StoredProcedure("dt_validateloginparams_u", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            sp.Command.AddParameter("@vchLoginName", vchLoginName, DbType.String, Nothing, Nothing)
            sp.Command.AddParameter("@vchPassword", vchPassword, DbType.String, Nothing, Nothing)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_vcsenabled
        '''</summary>
        Public Shared Function Dt_Vcsenabled() As StoredProcedure
            ' Parameterless, with the empty schema string used by every wrapper that takes no
            ' arguments.
            Dim sp As New StoredProcedure("dt_vcsenabled", DataService.GetInstance("SubSonicProviderGestRec"), "")
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_verstamp006
        '''</summary>
        Public Shared Function Dt_Verstamp006() As StoredProcedure
            ' Parameterless wrapper; the caller reads whatever the procedure returns after
            ' executing it.
            Dim sp As New StoredProcedure("dt_verstamp006", DataService.GetInstance("SubSonicProviderGestRec"), "")
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_verstamp007
        '''</summary>
        Public Shared Function Dt_Verstamp007() As StoredProcedure
            ' Built exactly like Dt_Verstamp006 apart from the procedure name.
            Dim sp As New StoredProcedure("dt_verstamp007", DataService.GetInstance("SubSonicProviderGestRec"), "")
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_WhoCheckedOut
        '''</summary>
        Public Shared Function Dt_Whocheckedout(ByVal chObjectType As String, ByVal vchObjectName As String, ByVal vchLoginName As String, ByVal vchPassword As String) As StoredProcedure
            ' Four text arguments and no integers; only chObjectType is fixed-length.
            Dim sp As New StoredProcedure("dt_whocheckedout", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            sp.Command.AddParameter("@chObjectType", chObjectType, DbType.AnsiStringFixedLength, Nothing, Nothing)
            sp.Command.AddParameter("@vchObjectName", vchObjectName, DbType.AnsiString, Nothing, Nothing)
            ' Login and password are non-Unicode here, as in the other non-_u wrappers.
            sp.Command.AddParameter("@vchLoginName", vchLoginName, DbType.AnsiString, Nothing, Nothing)
            sp.Command.AddParameter("@vchPassword", vchPassword, DbType.AnsiString, Nothing, Nothing)
            Return sp
        End Function
        '''<summary>
        '''Provides a strongly typed call to Dt_whocheckedout_u
        '''</summary>
        Public Shared Function Dt_Whocheckedout_U(ByVal chObjectType As String, ByVal vchObjectName As String, ByVal vchLoginName As String, ByVal vchPassword As String) As StoredProcedure
            ' _u counterpart of Dt_Whocheckedout.
            Dim sp As New StoredProcedure("dt_whocheckedout_u", DataService.GetInstance("SubSonicProviderGestRec"), "dbo")
            sp.Command.AddParameter("@chObjectType", chObjectType, DbType.AnsiStringFixedLength, Nothing, Nothing)
            ' From the object name onward the text is DbType.String, while chObjectType stays
            ' AnsiStringFixedLength.
            sp.Command.AddParameter("@vchObjectName", vchObjectName, DbType.String, Nothing, Nothing)
            sp.Command.AddParameter("@vchLoginName", vchLoginName, DbType.String, Nothing, Nothing)
            sp.Command.AddParameter("@vchPassword", vchPassword, DbType.String, Nothing, Nothing)
            Return sp
        End Function
    End Class
End Namespace
