''' <summary>
''' Constants shared by the business objects. Each object file names the status members in its
''' own way; every name of one role carries the same value.
''' </summary>
Public NotInheritable Class SysConst
    Public Enum SysObjStatusConstants
        ' New: SaveToDB inserts the object.
        SysObjStatus_New = 0
        sodsNew = 0
        SA_STATUS_ADD = 0
        SO_NEW = 0
        PjObjStatusInsertMode = 0
        objNew = 0
        sysNewObj = 0
        SysOBJ_NEW = 0
        lConst_Status_New = 0
        New_Row = 0
        SysObjStatusInit = 0
        OBJS_NEW = 0
        OBJ_NEW = 0
        SysObjStatusNew = 0
        StateNew = 0
        NEW_ = 0
        STATUS_NEW = 0
        OBJ_STATUS_NEW = 0
        ' Stored: loaded or saved, SaveToDB writes nothing.
        SysObjStatus_Stored = 1
        sodsLoaded = 1
        SA_STATUS_READ = 1
        SO_SAVED = 1
        PjObjStatusLoadFromDB = 1
        objNormal = 1
        sysInDBList = 1
        SysOBJ_SAVED = 1
        lConst_Status_Unchanged = 1
        Old = 1
        SysObjStatusReaded = 1
        OBJS_LOAD = 1
        OBJ_SAVED = 1
        SysObjStatusNormal = 1
        sysObjStatusReady = 1
        SysObjStatusSaved = 1
        StateBrowse = 1
        READ = 1
        STATUS_NORMAL = 1
        OBJ_SELECT = 1
        OBJ_STATUS_UNCHANGE = 1
        ' Modified: SaveToDB updates the row.
        SysObjStatus_Modify = 2
        sodsChange = 2
        SA_STATUS_MODIFY = 2
        SO_CHANGED = 2
        PjObjStatusModefyied = 2
        objChanged = 2
        sysUpdate = 2
        SysOBJ_EDITED = 2
        lConst_Status_Modified = 2
        Updated = 2
        SysObjStatusUpdated = 2
        OBJS_CHANGE = 2
        OBJ_CHANGED = 2
        SysObjStatusUpdate = 2
        SysObjStatusChanged = 2
        StateEdite = 2
        MODIFIED = 2
        STATUS_UPDATE = 2
        OBJ_UPDATE = 2
        OBJ_STATUS_CHANGED = 2
        ' Any other state (deleted, empty, booked, copy): SaveToDB refuses it.
        SysObjStatus_Deleted = 3
        sodsNotLoad = 3
        SA_STATUS_Del = 3
        SO_EMPTY = 3
        PjObjStatusDeleteConfirm = 3
        objNull = 3
        sysDelete = 3
        SysOBJ_DELETED = 3
        lConst_Status_Deleted = 3
        Deleted = 3
        OBJS_DELETE = 3
        OBJ_DELETED = 3
        SysObjStatusNull = 3
        sysObjStatusDelete = 3
        SysObjStatusEmpty = 3
        DESTROY = 3
        STATUS_BOOKED = 3
        OBJ_COPY = 3
        OBJ_STATUS_DELETE = 3
    End Enum

    Public Const cSysObjNew As SysObjStatusConstants = SysObjStatusConstants.SysObjStatus_New
    Public Const cSysObjLoaded As SysObjStatusConstants = SysObjStatusConstants.SysObjStatus_Stored
    Public Const cSysObjChanged As SysObjStatusConstants = SysObjStatusConstants.SysObjStatus_Modify
    Public Const cSysObjNothing As SysObjStatusConstants = SysObjStatusConstants.SysObjStatus_Deleted
    Public Const cSysOjbCopy As SysObjStatusConstants = SysObjStatusConstants.OBJ_COPY

    ''' <summary>The kinds of master data whose table and key column MT_GetMaintainFieldName gives.</summary>
    Public Enum MaintainTypeConstants
        MT_TYPE_CARPARK
    End Enum
End Class
