''' <summary>
''' Constants shared by the business objects: the object states that drive SaveToDB, and the
''' maintenance types.
''' </summary>
Public NotInheritable Class SysConst
    Public Enum SysObjStatusConstants
        ' New: SaveToDB inserts the object.
        SysObjStatusNew = 0
        ' Loaded: loaded or saved, SaveToDB writes nothing.
        SysObjStatusLoaded = 1
        ' Changed: SaveToDB updates the row.
        SysObjStatusChanged = 2
        ' Any other state (deleted, empty, copy): SaveToDB refuses it.
        SysObjStatusDeleted = 3
    End Enum

    Public Const cSysObjNew As SysObjStatusConstants = SysObjStatusConstants.SysObjStatusNew
    Public Const cSysObjLoaded As SysObjStatusConstants = SysObjStatusConstants.SysObjStatusLoaded
    Public Const cSysObjChanged As SysObjStatusConstants = SysObjStatusConstants.SysObjStatusChanged
    Public Const cSysObjNothing As SysObjStatusConstants = SysObjStatusConstants.SysObjStatusDeleted
    Public Const cSysObjCopy As SysObjStatusConstants = SysObjStatusConstants.SysObjStatusDeleted

    ''' <summary>The kinds of master data whose table and key column MT_GetMaintainFieldName gives.</summary>
    Public Enum MaintainTypeConstants
        MT_TYPE_CARPARK
    End Enum
End Class
