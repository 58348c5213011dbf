Imports SubSonic
Imports SubSonic.Schema
Imports SubSonic.Utilities

Namespace DALGESTREC
    #Region "Simple Update"
    
    
    #End Region
End Namespace
