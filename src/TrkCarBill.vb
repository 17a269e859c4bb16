Imports AWSysBase.SysConst

''' <summary>
''' Holds one row of the TrkCarBill table. Property setters track edits through lObjStatus, and
''' SaveToDB uses that status to choose between INSERT, UPDATE and no database work at all. All
''' database access goes through the inherited G_objService.
''' </summary>
Public Class TrkCarBill
Inherits AWSysBase.SysBaseCargo

#Region "对象内部变量声明"
    ''' <summary>
    ''' New means the values are to be saved as a new row. Changed means a loaded row has been
    ''' edited since the load or the last save. Loaded means the values match the stored row as
    ''' far as this object has seen.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Holds the text returned by ErrorMessage. It starts as Nothing, and VB concatenation treats
    ''' Nothing as empty, so the first append yields only the new text. ClearData does not touch it,
    ''' so a message written on LoadFromDB's failure path is still there after the clear that
    ''' follows.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' -1 means no stored row. A positive value comes from a load, a successful insert or the
    ''' TrkCarBillID setter.
    ''' </summary>
    Private lTrkCarBillID As Integer
    ''' <summary>
    ''' Unlike the other Integer fields, this one is reset to -1 by ClearData. On a fresh or cleared
    ''' object, assigning -1 through OrderBillID is therefore not a change, while assigning 0 is.
    ''' </summary>
    Private lOrderBillID As Integer
    Private strCarBillSiteNo As String
    ''' <summary>
    ''' The Integer fields from here on are read through CInt over SB_MyVal and written bare through
    ''' SB_FormatSQLNumber. Each one matches a column of the same name in the SELECT, UPDATE and
    ''' INSERT text.
    ''' </summary>
    Private lCarBillType As Integer
    Private lCarBillStatus As Integer
    Private lCarBillInnerType As Integer
    Private lCarAirSeaType As Integer
    Private lCarBillOpType As Integer
    Private strCarBillNote As String
    Private lCarOverFlag As Integer
    ''' <summary>
    ''' Date fields are read through DB_MyDate. They are sent to the database as quoted yyyy-MM-dd
    ''' HH:mm:ss text rather than as typed parameters, so the database's reading of that text
    ''' decides what is stored.
    ''' </summary>
    Private dtCarOverDate As Date
    Private strCarOverPersonNo As String
    Private strCarBillFlowNo As String
    Private strCarBillCode As String
    Private strCarBillBarCode As String
    Private strCarBillLinerNo As String
    Private lCarBillLinerType As Integer
    Private strDepartmentNo As String
    Private strOpNo As String
    Private strTruckCarrierNo As String
    Private strTruckContact As String
    Private strTruckTel As String
    Private strTruckEmail As String
    Private strCarCode As String
    Private strCarTypeNo As String
    Private strCarBodyCode As String
    Private strCarSealCode As String
    Private strLocLoadNo As String
    Private strLocDestNo As String
    Private strDriverNo As String
    Private strDriverMobile As String
    Private strSubDriverNo As String
    Private strEscortNo As String
    Private dtCarPreOutStkDate As Date
    Private strGPSLocation As String
    Private dtCarPreDepartDate As Date
    Private dtCarActDepartDate As Date
    Private dtCarPreArrDate As Date
    Private dtCarActArrDate As Date
    ''' <summary>
    ''' Decimal fields take SB_MyVal's result without CInt, so they keep fraction digits that an
    ''' Integer field would round away.
    ''' </summary>
    Private cTimeLimitCount As Decimal
    Private cDistanceStd As Decimal
    Private cDistanceReal As Decimal
    Private cMeterStart As Decimal
    Private cMeterEnd As Decimal
    Private cOilStd As Decimal
    Private cOilReal As Decimal
    Private cCarTotalQty As Decimal
    Private cCarTotalWT As Decimal
    Private cCarTotalVol As Decimal
    Private cCarTotalPkg As Decimal
    Private strMakingPersonNo As String
    Private dtMakingDate As Date
    Private lStowageFlag As Integer
    Private strStowagePersonNo As String
    Private dtStowageDate As Date
    Private cUseHourCount As Decimal
    Private lCarRoadType As Integer
    Private strCostFeeGrpNo As String
    Private lCarType As Integer
    Private strDriverName1 As String
    Private strDriverName2 As String
    Private strLoadAddress As String
    Private strDestAddress As String
    Private dtOPDate As Date
    Private strOPNote As String
    Private cCarBillCount As Decimal
    Private cCarArriQty As Decimal
    Private cCarArriPkgQty As Decimal
    Private cCarArriWT As Decimal
    Private cCarArriVol As Decimal
    Private strReceiptCode As String
    Private dtReceiptDate As Date
    Private strReceiptPersonNo As String
    Private strReceiptNote As String
    Private lReceiptType As Integer
    Private cCarBillBadQty As Decimal
    Private cCarBillBadWT As Decimal
    Private cCarBillBadVol As Decimal
    Private cCarBillSmallQty As Decimal
    Private cCarBillSmallWT As Decimal
    Private cCarBillSmallVol As Decimal
    Private cCarBillSignQty As Decimal
    Private cCarBillSignWT As Decimal
    Private cCarBillSignVol As Decimal
    Private strDoCarBillCode As String
    Private lReserveFlag As Integer
    Private dtReserveDate As Date
    Private strReservePersonNo As String
    Private strReserveNote As String
    Private strReserveCode As String
    Private lReserveNum As Integer
#End Region

    ''' <summary>
    ''' A new object starts from ClearData, with ID -1 and status New, so its first SaveToDB
    ''' inserts.
    ''' </summary>
    Public Sub New()
        ' Routing through SetDefaultNew makes a new object identical to one just cleared.
        ' strErrorMsg is left as Nothing, and G_objService is whatever the base class holds until
        ' SetService replaces it.
        SetDefaultNew()
    End Sub

#Region "对象属性定义"
    ''' <summary>
    ''' The service is stored only while it reports a live connection. On False, whatever service
    ''' was stored before stays in use. Load, Save and Delete still check DB_IsConnect on every
    ''' call, because the connection can drop after this point.
    ''' </summary>
    Public Function SetService(ByVal objSvc As AWSysBase.SysServer) As Boolean
        ' There is no error handler here, so passing Nothing raises a NullReferenceException at
        ' this check instead of returning False.
        If objSvc.DB_IsConnect Then
            ' Replacing the service does not reload or clear anything. The object keeps its values
            ' and status, and the next Load, Save or Delete runs against the new connection.
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The setter accepts any value without checks. Forcing New on a loaded object makes the
    ''' next save insert a copy, and forcing Changed makes it write every column.
    ''' </summary>
    Public Property ObjStatus As AWSysBase.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal NewValue As AWSysBase.SysConst.SysObjStatusConstants)
            ' The comparison only skips assigning an equal value, so the outcome is the same
            ' either way. ChangeObjStatus is not involved here.
            If lObjStatus <> NewValue Then
                lObjStatus = NewValue
            End If
        End Set
    End Property

    ''' <summary>
    ''' LoadFromDB, SaveToDB, Delete and LoadDataFromDB append to this text and never clear it. Set
    ''' it to "" before a call to see only that call's messages.
    ''' </summary>
    Public Property ErrorMessage As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal NewMessage As String)
            ' Any text can be assigned, including Nothing. Some failure paths assign a fixed
            ' message before appending, so a message set here survives only on paths that just
            ' append, such as a runtime error raised inside a service call.
            strErrorMsg = NewMessage
        End Set
    End Property

    ''' <summary>
    ''' Setting the key never calls ChangeObjStatus, so it neither marks the object changed nor
    ''' causes a save. It only decides which row LoadFromDB, CopyFromDB, Delete and an update target
    ''' when they run without an explicit key.
    ''' </summary>
    Public Property TrkCarBillID As Integer
        Get
            TrkCarBillID = lTrkCarBillID
        End Get
        Set(ByVal NewValue As Integer)
            ' The value is stored as given, with no check against the database. Setting another
            ' row's ID on a held object and then calling LoadFromDB() replaces every field with
            ' that row. A negative value makes LoadFromDB, CopyFromDB and Delete give up unless
            ' they are passed a key.
            lTrkCarBillID = NewValue
        End Set
    End Property

    ''' <summary>
    ''' Example: after ClearData the field is -1. Assigning 17 changes it, and because the object is
    ''' New the status stays New. Had the object been Loaded, it would now be Changed.
    ''' </summary>
    Public Property OrderBillID As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal NewValue As Integer)
            ' Each setter marks the object changed only when the value really differs. Assigning
            ' the same value again keeps a loaded object Loaded, and SaveToDB then skips the
            ' update.
            If lOrderBillID <> NewValue Then
                lOrderBillID = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBillSiteNo As String
        Get
            CarBillSiteNo = strCarBillSiteNo
        End Get
        Set(ByVal NewValue As String)
            ' VB string comparison treats Nothing and "" as equal, so replacing one with the other
            ' is not counted as a change.
            If strCarBillSiteNo <> NewValue Then
                strCarBillSiteNo = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer setters keep any value, negative ones included. Nothing here restricts CarBillType
    ''' to a set of codes, so any such check is left to callers or the database.
    ''' </summary>
    Public Property CarBillType As Integer
        Get
            CarBillType = lCarBillType
        End Get
        Set(ByVal NewValue As Integer)
            If lCarBillType <> NewValue Then
                lCarBillType = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBillStatus As Integer
        Get
            CarBillStatus = lCarBillStatus
        End Get
        Set(ByVal NewValue As Integer)
            If lCarBillStatus <> NewValue Then
                lCarBillStatus = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBillInnerType As Integer
        Get
            CarBillInnerType = lCarBillInnerType
        End Get
        Set(ByVal NewValue As Integer)
            If lCarBillInnerType <> NewValue Then
                lCarBillInnerType = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarAirSeaType As Integer
        Get
            CarAirSeaType = lCarAirSeaType
        End Get
        Set(ByVal NewValue As Integer)
            If lCarAirSeaType <> NewValue Then
                lCarAirSeaType = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBillOpType As Integer
        Get
            CarBillOpType = lCarBillOpType
        End Get
        Set(ByVal NewValue As Integer)
            If lCarBillOpType <> NewValue Then
                lCarBillOpType = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' String setters keep the text exactly as given, with no trimming or length check. A value too
    ''' long for its column is only met by the database at save time, and a failure there leaves the
    ''' status as it was.
    ''' </summary>
    Public Property CarBillNote As String
        Get
            CarBillNote = strCarBillNote
        End Get
        Set(ByVal NewValue As String)
            If strCarBillNote <> NewValue Then
                strCarBillNote = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag fields are Integers, not Booleans, so any value is kept. Setting a flag does not touch
    ''' the related date or person fields, which must be set on their own.
    ''' </summary>
    Public Property CarOverFlag As Integer
        Get
            CarOverFlag = lCarOverFlag
        End Get
        Set(ByVal NewValue As Integer)
            If lCarOverFlag <> NewValue Then
                lCarOverFlag = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The cleared value 1900-01-01 is a real date, so assigning it again is not a change.
    ''' Assigning the Date type's own default, midnight on 1 January of year 1, is a change.
    ''' </summary>
    Public Property CarOverDate As Date
        Get
            CarOverDate = dtCarOverDate
        End Get
        Set(ByVal NewValue As Date)
            ' Date comparison includes the time of day, so changing only the time marks the object
            ' changed.
            If dtCarOverDate <> NewValue Then
                dtCarOverDate = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarOverPersonNo As String
        Get
            CarOverPersonNo = strCarOverPersonNo
        End Get
        Set(ByVal NewValue As String)
            If strCarOverPersonNo <> NewValue Then
                strCarOverPersonNo = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBillFlowNo As String
        Get
            CarBillFlowNo = strCarBillFlowNo
        End Get
        Set(ByVal NewValue As String)
            If strCarBillFlowNo <> NewValue Then
                strCarBillFlowNo = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBillCode As String
        Get
            CarBillCode = strCarBillCode
        End Get
        Set(ByVal NewValue As String)
            If strCarBillCode <> NewValue Then
                strCarBillCode = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBillBarCode As String
        Get
            CarBillBarCode = strCarBillBarCode
        End Get
        Set(ByVal NewValue As String)
            If strCarBillBarCode <> NewValue Then
                strCarBillBarCode = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBillLinerNo As String
        Get
            CarBillLinerNo = strCarBillLinerNo
        End Get
        Set(ByVal NewValue As String)
            If strCarBillLinerNo <> NewValue Then
                strCarBillLinerNo = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBillLinerType As Integer
        Get
            CarBillLinerType = lCarBillLinerType
        End Get
        Set(ByVal NewValue As Integer)
            If lCarBillLinerType <> NewValue Then
                lCarBillLinerType = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DepartmentNo As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal NewValue As String)
            If strDepartmentNo <> NewValue Then
                strDepartmentNo = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OpNo As String
        Get
            OpNo = strOpNo
        End Get
        Set(ByVal NewValue As String)
            If strOpNo <> NewValue Then
                strOpNo = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckCarrierNo As String
        Get
            TruckCarrierNo = strTruckCarrierNo
        End Get
        Set(ByVal NewValue As String)
            If strTruckCarrierNo <> NewValue Then
                strTruckCarrierNo = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckContact As String
        Get
            TruckContact = strTruckContact
        End Get
        Set(ByVal NewValue As String)
            If strTruckContact <> NewValue Then
                strTruckContact = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckTel As String
        Get
            TruckTel = strTruckTel
        End Get
        Set(ByVal NewValue As String)
            If strTruckTel <> NewValue Then
                strTruckTel = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckEmail As String
        Get
            TruckEmail = strTruckEmail
        End Get
        Set(ByVal NewValue As String)
            If strTruckEmail <> NewValue Then
                strTruckEmail = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarCode As String
        Get
            CarCode = strCarCode
        End Get
        Set(ByVal NewValue As String)
            If strCarCode <> NewValue Then
                strCarCode = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarTypeNo As String
        Get
            CarTypeNo = strCarTypeNo
        End Get
        Set(ByVal NewValue As String)
            If strCarTypeNo <> NewValue Then
                strCarTypeNo = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBodyCode As String
        Get
            CarBodyCode = strCarBodyCode
        End Get
        Set(ByVal NewValue As String)
            If strCarBodyCode <> NewValue Then
                strCarBodyCode = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarSealCode As String
        Get
            CarSealCode = strCarSealCode
        End Get
        Set(ByVal NewValue As String)
            If strCarSealCode <> NewValue Then
                strCarSealCode = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LocLoadNo As String
        Get
            LocLoadNo = strLocLoadNo
        End Get
        Set(ByVal NewValue As String)
            If strLocLoadNo <> NewValue Then
                strLocLoadNo = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LocDestNo As String
        Get
            LocDestNo = strLocDestNo
        End Get
        Set(ByVal NewValue As String)
            If strLocDestNo <> NewValue Then
                strLocDestNo = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DriverNo As String
        Get
            DriverNo = strDriverNo
        End Get
        Set(ByVal NewValue As String)
            If strDriverNo <> NewValue Then
                strDriverNo = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DriverMobile As String
        Get
            DriverMobile = strDriverMobile
        End Get
        Set(ByVal NewValue As String)
            If strDriverMobile <> NewValue Then
                strDriverMobile = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubDriverNo As String
        Get
            SubDriverNo = strSubDriverNo
        End Get
        Set(ByVal NewValue As String)
            If strSubDriverNo <> NewValue Then
                strSubDriverNo = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EscortNo As String
        Get
            EscortNo = strEscortNo
        End Get
        Set(ByVal NewValue As String)
            If strEscortNo <> NewValue Then
                strEscortNo = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Example for the time-of-day rule: a field holding 1900-01-01 00:00:00 that is set to the
    ''' same moment plus 400 milliseconds counts as changed. After a save and reload it comes back
    ''' without the fraction, because the fraction is not sent.
    ''' </summary>
    Public Property CarPreOutStkDate As Date
        Get
            CarPreOutStkDate = dtCarPreOutStkDate
        End Get
        Set(ByVal NewValue As Date)
            If dtCarPreOutStkDate <> NewValue Then
                dtCarPreOutStkDate = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property GPSLocation As String
        Get
            GPSLocation = strGPSLocation
        End Get
        Set(ByVal NewValue As String)
            If strGPSLocation <> NewValue Then
                strGPSLocation = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarPreDepartDate As Date
        Get
            CarPreDepartDate = dtCarPreDepartDate
        End Get
        Set(ByVal NewValue As Date)
            If dtCarPreDepartDate <> NewValue Then
                dtCarPreDepartDate = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarActDepartDate As Date
        Get
            CarActDepartDate = dtCarActDepartDate
        End Get
        Set(ByVal NewValue As Date)
            If dtCarActDepartDate <> NewValue Then
                dtCarActDepartDate = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarPreArrDate As Date
        Get
            CarPreArrDate = dtCarPreArrDate
        End Get
        Set(ByVal NewValue As Date)
            If dtCarPreArrDate <> NewValue Then
                dtCarPreArrDate = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarActArrDate As Date
        Get
            CarActArrDate = dtCarActArrDate
        End Get
        Set(ByVal NewValue As Date)
            If dtCarActArrDate <> NewValue Then
                dtCarActArrDate = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal equality ignores trailing zeros, so assigning 2.50 over 2.5 is not a change and the
    ''' field keeps 2.5. Only a different numeric value marks the object.
    ''' </summary>
    Public Property TimeLimitCount As Decimal
        Get
            TimeLimitCount = cTimeLimitCount
        End Get
        Set(ByVal NewValue As Decimal)
            If cTimeLimitCount <> NewValue Then
                cTimeLimitCount = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DistanceStd As Decimal
        Get
            DistanceStd = cDistanceStd
        End Get
        Set(ByVal NewValue As Decimal)
            If cDistanceStd <> NewValue Then
                cDistanceStd = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DistanceReal As Decimal
        Get
            DistanceReal = cDistanceReal
        End Get
        Set(ByVal NewValue As Decimal)
            If cDistanceReal <> NewValue Then
                cDistanceReal = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' MeterStart and MeterEnd are independent. Nothing here checks that the end is not below the
    ''' start, and nothing derives DistanceReal from them.
    ''' </summary>
    Public Property MeterStart As Decimal
        Get
            MeterStart = cMeterStart
        End Get
        Set(ByVal NewValue As Decimal)
            If cMeterStart <> NewValue Then
                cMeterStart = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MeterEnd As Decimal
        Get
            MeterEnd = cMeterEnd
        End Get
        Set(ByVal NewValue As Decimal)
            If cMeterEnd <> NewValue Then
                cMeterEnd = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OilStd As Decimal
        Get
            OilStd = cOilStd
        End Get
        Set(ByVal NewValue As Decimal)
            If cOilStd <> NewValue Then
                cOilStd = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OilReal As Decimal
        Get
            OilReal = cOilReal
        End Get
        Set(ByVal NewValue As Decimal)
            If cOilReal <> NewValue Then
                cOilReal = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Totals are plain settable values. Nothing in this class adds them up from other fields or
    ''' checks them against the arrival, bad, small or sign quantities.
    ''' </summary>
    Public Property CarTotalQty As Decimal
        Get
            CarTotalQty = cCarTotalQty
        End Get
        Set(ByVal NewValue As Decimal)
            If cCarTotalQty <> NewValue Then
                cCarTotalQty = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarTotalWT As Decimal
        Get
            CarTotalWT = cCarTotalWT
        End Get
        Set(ByVal NewValue As Decimal)
            If cCarTotalWT <> NewValue Then
                cCarTotalWT = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarTotalVol As Decimal
        Get
            CarTotalVol = cCarTotalVol
        End Get
        Set(ByVal NewValue As Decimal)
            If cCarTotalVol <> NewValue Then
                cCarTotalVol = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarTotalPkg As Decimal
        Get
            CarTotalPkg = cCarTotalPkg
        End Get
        Set(ByVal NewValue As Decimal)
            If cCarTotalPkg <> NewValue Then
                cCarTotalPkg = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal NewValue As String)
            If strMakingPersonNo <> NewValue Then
                strMakingPersonNo = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal NewValue As Date)
            If dtMakingDate <> NewValue Then
                dtMakingDate = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StowageFlag As Integer
        Get
            StowageFlag = lStowageFlag
        End Get
        Set(ByVal NewValue As Integer)
            If lStowageFlag <> NewValue Then
                lStowageFlag = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StowagePersonNo As String
        Get
            StowagePersonNo = strStowagePersonNo
        End Get
        Set(ByVal NewValue As String)
            If strStowagePersonNo <> NewValue Then
                strStowagePersonNo = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StowageDate As Date
        Get
            StowageDate = dtStowageDate
        End Get
        Set(ByVal NewValue As Date)
            If dtStowageDate <> NewValue Then
                dtStowageDate = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UseHourCount As Decimal
        Get
            UseHourCount = cUseHourCount
        End Get
        Set(ByVal NewValue As Decimal)
            If cUseHourCount <> NewValue Then
                cUseHourCount = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarRoadType As Integer
        Get
            CarRoadType = lCarRoadType
        End Get
        Set(ByVal NewValue As Integer)
            If lCarRoadType <> NewValue Then
                lCarRoadType = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CostFeeGrpNo As String
        Get
            CostFeeGrpNo = strCostFeeGrpNo
        End Get
        Set(ByVal NewValue As String)
            If strCostFeeGrpNo <> NewValue Then
                strCostFeeGrpNo = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarType As Integer
        Get
            CarType = lCarType
        End Get
        Set(ByVal NewValue As Integer)
            If lCarType <> NewValue Then
                lCarType = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' DriverName1 and DriverName2 are stored separately from DriverNo and SubDriverNo. Setting one
    ''' never updates the other.
    ''' </summary>
    Public Property DriverName1 As String
        Get
            DriverName1 = strDriverName1
        End Get
        Set(ByVal NewValue As String)
            If strDriverName1 <> NewValue Then
                strDriverName1 = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DriverName2 As String
        Get
            DriverName2 = strDriverName2
        End Get
        Set(ByVal NewValue As String)
            If strDriverName2 <> NewValue Then
                strDriverName2 = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadAddress As String
        Get
            LoadAddress = strLoadAddress
        End Get
        Set(ByVal NewValue As String)
            If strLoadAddress <> NewValue Then
                strLoadAddress = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DestAddress As String
        Get
            DestAddress = strDestAddress
        End Get
        Set(ByVal NewValue As String)
            If strDestAddress <> NewValue Then
                strDestAddress = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OPDate As Date
        Get
            OPDate = dtOPDate
        End Get
        Set(ByVal NewValue As Date)
            If dtOPDate <> NewValue Then
                dtOPDate = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OPNote As String
        Get
            OPNote = strOPNote
        End Get
        Set(ByVal NewValue As String)
            If strOPNote <> NewValue Then
                strOPNote = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the Integer fields, this one accepts fractions. A value of 1.5 is kept and saved as
    ''' given.
    ''' </summary>
    Public Property CarBillCount As Decimal
        Get
            CarBillCount = cCarBillCount
        End Get
        Set(ByVal NewValue As Decimal)
            If cCarBillCount <> NewValue Then
                cCarBillCount = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarArriQty As Decimal
        Get
            CarArriQty = cCarArriQty
        End Get
        Set(ByVal NewValue As Decimal)
            If cCarArriQty <> NewValue Then
                cCarArriQty = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarArriPkgQty As Decimal
        Get
            CarArriPkgQty = cCarArriPkgQty
        End Get
        Set(ByVal NewValue As Decimal)
            If cCarArriPkgQty <> NewValue Then
                cCarArriPkgQty = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarArriWT As Decimal
        Get
            CarArriWT = cCarArriWT
        End Get
        Set(ByVal NewValue As Decimal)
            If cCarArriWT <> NewValue Then
                cCarArriWT = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarArriVol As Decimal
        Get
            CarArriVol = cCarArriVol
        End Get
        Set(ByVal NewValue As Decimal)
            If cCarArriVol <> NewValue Then
                cCarArriVol = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReceiptCode As String
        Get
            ReceiptCode = strReceiptCode
        End Get
        Set(ByVal NewValue As String)
            If strReceiptCode <> NewValue Then
                strReceiptCode = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReceiptDate As Date
        Get
            ReceiptDate = dtReceiptDate
        End Get
        Set(ByVal NewValue As Date)
            If dtReceiptDate <> NewValue Then
                dtReceiptDate = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReceiptPersonNo As String
        Get
            ReceiptPersonNo = strReceiptPersonNo
        End Get
        Set(ByVal NewValue As String)
            If strReceiptPersonNo <> NewValue Then
                strReceiptPersonNo = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReceiptNote As String
        Get
            ReceiptNote = strReceiptNote
        End Get
        Set(ByVal NewValue As String)
            If strReceiptNote <> NewValue Then
                strReceiptNote = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReceiptType As Integer
        Get
            ReceiptType = lReceiptType
        End Get
        Set(ByVal NewValue As Integer)
            If lReceiptType <> NewValue Then
                lReceiptType = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBillBadQty As Decimal
        Get
            CarBillBadQty = cCarBillBadQty
        End Get
        Set(ByVal NewValue As Decimal)
            If cCarBillBadQty <> NewValue Then
                cCarBillBadQty = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBillBadWT As Decimal
        Get
            CarBillBadWT = cCarBillBadWT
        End Get
        Set(ByVal NewValue As Decimal)
            If cCarBillBadWT <> NewValue Then
                cCarBillBadWT = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBillBadVol As Decimal
        Get
            CarBillBadVol = cCarBillBadVol
        End Get
        Set(ByVal NewValue As Decimal)
            If cCarBillBadVol <> NewValue Then
                cCarBillBadVol = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBillSmallQty As Decimal
        Get
            CarBillSmallQty = cCarBillSmallQty
        End Get
        Set(ByVal NewValue As Decimal)
            If cCarBillSmallQty <> NewValue Then
                cCarBillSmallQty = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBillSmallWT As Decimal
        Get
            CarBillSmallWT = cCarBillSmallWT
        End Get
        Set(ByVal NewValue As Decimal)
            If cCarBillSmallWT <> NewValue Then
                cCarBillSmallWT = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBillSmallVol As Decimal
        Get
            CarBillSmallVol = cCarBillSmallVol
        End Get
        Set(ByVal NewValue As Decimal)
            If cCarBillSmallVol <> NewValue Then
                cCarBillSmallVol = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBillSignQty As Decimal
        Get
            CarBillSignQty = cCarBillSignQty
        End Get
        Set(ByVal NewValue As Decimal)
            If cCarBillSignQty <> NewValue Then
                cCarBillSignQty = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBillSignWT As Decimal
        Get
            CarBillSignWT = cCarBillSignWT
        End Get
        Set(ByVal NewValue As Decimal)
            If cCarBillSignWT <> NewValue Then
                cCarBillSignWT = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBillSignVol As Decimal
        Get
            CarBillSignVol = cCarBillSignVol
        End Get
        Set(ByVal NewValue As Decimal)
            If cCarBillSignVol <> NewValue Then
                cCarBillSignVol = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DoCarBillCode As String
        Get
            DoCarBillCode = strDoCarBillCode
        End Get
        Set(ByVal NewValue As String)
            If strDoCarBillCode <> NewValue Then
                strDoCarBillCode = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReserveFlag As Integer
        Get
            ReserveFlag = lReserveFlag
        End Get
        Set(ByVal NewValue As Integer)
            If lReserveFlag <> NewValue Then
                lReserveFlag = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReserveDate As Date
        Get
            ReserveDate = dtReserveDate
        End Get
        Set(ByVal NewValue As Date)
            If dtReserveDate <> NewValue Then
                dtReserveDate = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReservePersonNo As String
        Get
            ReservePersonNo = strReservePersonNo
        End Get
        Set(ByVal NewValue As String)
            If strReservePersonNo <> NewValue Then
                strReservePersonNo = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReserveNote As String
        Get
            ReserveNote = strReserveNote
        End Get
        Set(ByVal NewValue As String)
            If strReserveNote <> NewValue Then
                strReserveNote = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReserveCode As String
        Get
            ReserveCode = strReserveCode
        End Get
        Set(ByVal NewValue As String)
            If strReserveCode <> NewValue Then
                strReserveCode = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReserveNum As Integer
        Get
            ReserveNum = lReserveNum
        End Get
        Set(ByVal NewValue As Integer)
            If lReserveNum <> NewValue Then
                lReserveNum = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

#End Region


#Region "存取数据库方法，包括:LoadFromDB,SaveToDB和内部数据库操作函数"
    ''' <summary>
    ''' Reads one TrkCarBill row into this object. With no key the current ID is used. On success
    ''' the object holds the row and is Loaded; on any failure it is cleared to a blank new
    ''' record.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error in this method, including one raised by a G_objService call, jumps to
        ' L1 and clears the object.
        On Error GoTo L1

        ' Only a negative argument falls back to the held ID, and 0 is looked up like any other
        ' key. LoadFromDB() on a fresh object therefore tries -1, fails the next check and returns
        ' False.
        If lKey < 0 Then lKey = lTrkCarBillID
        ' Leaving here returns the default False before any field or strErrorMsg is touched, so
        ' the object keeps its current values.
        If lKey < 0 Then Exit Function

        ' From here every exit except the success path returns False, because True is assigned
        ' only after the row has been read.
        LoadFromDB = False
        ' If the inherited G_objService has not been set, this access raises an error, and the
        ' handler sends it to L1 like any other failure.
        If G_objService.DB_IsConnect Then
            ' A key with no row and an error while reading both come back as False and take the
            ' same jump, so the return value cannot tell them apart. Only a read error adds text
            ' to strErrorMsg on the way.
            If Not LoadDataFromDB(lKey) Then GoTo L1
            ' LoadDataFromDB has already set lTrkCarBillID from the row's own TrkCarBillID column.
            ' Since the row was selected by that column, the two values agree.
            lTrkCarBillID = lKey
            LoadFromDB = True
        Else
            ' This path assigns the message, replacing any earlier text, and L1 then appends the
            ' runtime error text.
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The fields were written to the private variables directly, bypassing the setters, so the
        ' status is set here. Loaded means a SaveToDB without further edits does nothing.
        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
        ' Without this exit the success path would fall into L1 and clear the row it has just
        ' loaded.
        Exit Function
L1:
        ' Every failure, including a key with no row, wipes all fields, resets the ID to -1 and
        ' sets the status to New. A failed load therefore leaves a blank new record, and a
        ' SaveToDB after it would insert that blank record rather than update anything.
        ClearData()
        ' ErrorToString() gives the text of the last runtime error, or an empty string when none
        ' was raised. On the missing-row path the function returns False with strErrorMsg possibly
        ' unchanged. Messages are only appended here, never reset, so they pile up across calls
        ' until ErrorMessage is cleared.
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    ''' <summary>
    ''' Prepares this object to be saved as a new row holding the values of row lKey. Nothing is
    ''' written until SaveToDB. It returns False when there is no usable key or the load fails, and
    ''' a failed load leaves the object blank.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' This is the same fallback as in LoadFromDB: only a negative argument uses the held ID.
        If lKey < 0 Then lKey = lTrkCarBillID

        If lKey < 0 Then
            ' With no usable key nothing is read or cleared, and strErrorMsg is left as it was.
            CopyFromDB = False
        ElseIf lKey = lTrkCarBillID And lObjStatus = SysObjStatusConstants.SysObjStatusLoaded Then
            ' A Loaded object with the same ID already holds that row unedited, so no read is
            ' needed and only the key and status are reset. Example: after LoadFromDB(42),
            ' CopyFromDB() skips the database, and a following SaveToDB inserts a second row that
            ' gets a new ID.
            lTrkCarBillID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            'set key to -1 & NEW ID
            lTrkCarBillID = -1
            ' With the ID at -1 and the status New, the loaded values act as a template.
            ' SaveToDB inserts them as a second row and does not touch the source row.
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            ' This branch also serves a Changed or New object whose ID matches lKey. Its unsaved
            ' edits are overwritten by the stored row before the row becomes a template.
            CopyFromDB = True
        Else
            ' The failed load has already appended its messages and cleared the object, so the
            ' caller sees False together with a blank New record.
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' Writes this object to TrkCarBill according to its status. It returns True only when the
    ''' database step succeeded or none was needed, and it leaves the status Loaded on success.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        ' Errors raised while building the SQL text or inside the service calls also end at L2 and
        ' return False.
        On Error GoTo L2

        SaveToDB = False
        ' The connection is checked before the status. Even an unedited Loaded object therefore
        ' returns False when the service is disconnected, although it needs no database work.
        If G_objService.DB_IsConnect Then
            ' The status decides the statement. New inserts, Changed updates by ID,
            ' Loaded returns True without touching the database, and any other value, such as
            ' Deleted, is rejected. Setting ObjStatus to Changed first forces a full update of
            ' an unedited object.
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusNew
                    ' GetInsertSQL leaves out TrkCarBillID, so an object prepared by CopyFromDB
                    ' does not reuse its source row's key.
                    strSQL = GetInsertSQL()
                    ' The ID returned by DB_GetInsertID is stored before it is checked. After a
                    ' failed insert, lTrkCarBillID therefore holds that returned value (zero or
                    ' less) rather than -1. The status stays New, so the next SaveToDB tries
                    ' the insert again. Only a positive ID counts as success.
                    lTrkCarBillID = G_objService.DB_GetInsertID(strSQL, False)
                    If lTrkCarBillID > 0 Then
                        ' After a good insert the object is Loaded with its new key. A later edit
                        ' makes it Changed, and the next save updates this same row instead of
                        ' inserting again.
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                    Else
                        ' The message is assigned, replacing earlier text, and L2 then appends any
                        ' runtime error text.
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.SysObjStatusChanged
                    ' GetUpdateSQL targets the row whose ID is held now. That ID may have been set
                    ' through TrkCarBillID rather than by a load.
                    strSQL = GetUpdateSQL()
                    ' Success is whatever DB_ExecUpdateSQL reports. On False the status stays
                    ' Changed, so a later SaveToDB tries the update again.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        ' Once the object is Loaded, a second SaveToDB with no edits in between
                        ' returns True without running the update again.
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If

                Case SysObjStatusConstants.SysObjStatusLoaded
                    'do nothing except return true
                    SaveToDB = True
                ' No code in this class sets the Deleted status, not even Delete. This branch is
                ' reached only after a caller sets ObjStatus to Deleted or to another value
                ' outside the three handled above.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If
        ' Keeps the success paths from running the L2 handler, which would append error text after
        ' a successful save.
        Exit Function
L2:
        ' On failure the field values are left as they were, so the save can be repeated once the
        ' cause is dealt with. Only strErrorMsg grows, and on the insert path the ID may have
        ' changed as noted above.
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    ''' <summary>
    ''' Deletes the row with the given key or, when no key is given, the row whose ID this object
    ''' holds. Success depends only on DB_ExecUpdateSQL returning True.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        ' Unlike the handler in LoadFromDB, the one at L1 does not clear the object, so a failed
        ' delete keeps the fields, ID and status.
        On Error GoTo L1
        ' Only a negative argument falls back to the held ID, so Delete(0) sends key 0 to the
        ' database.
        If lKey < 0 Then lKey = lTrkCarBillID

        ' With neither a key nor a loaded ID there is nothing to delete. This returns False before
        ' the connection is checked.
        If lKey < 0 Then
            ' Here the message replaces any earlier text instead of being appended, and no handler
            ' runs.
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        ' The return value starts False here, so every jump to L1 below returns False.
        Delete = False
        ' The connection is checked only after the key, so a missing key is reported even when no
        ' service is connected.
        If G_objService.DB_IsConnect Then
            ' lKey is a non-negative Integer at this point, so only digits are placed in the
            ' statement.
            strSQL = "Delete From TrkCarBill Where TrkCarBillID= " & lKey
            ' Success is taken from this call alone, and whether any row had the key is not
            ' checked here. Delete therefore reports whatever DB_ExecUpdateSQL returns for a key
            ' with no row.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' ClearData below sets New again and also drops the ID to -1. A SaveToDB after the
                ' delete therefore inserts rather than updating the removed row.
                lObjStatus = SysObjStatusConstants.SysObjStatusNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            ' Delete is already True from the branch above, and this assignment repeats it on the
            ' same path.
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' This runs after every successful delete, even when lKey named a different row from the
        ' one held in this object. The object always ends blank, with ID -1 and status New.
        ClearData()
        ' Ends the success path before L1, so no error text is appended after a good delete.
        Exit Function
L1:
        ' The object still describes the row it held, with its status and ID unchanged, so Delete
        ' can be repeated once the cause is dealt with.
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    ''' <summary>
    ''' Called only from LoadFromDB, after the connection check there. It reads the row with the
    ''' given key straight into the private fields and reports True or False. Setting the status is
    ''' left to the caller.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim objRSTC As ADODB.Recordset
        ' Any error from the select, a missing column or a conversion lands at L0, which closes
        ' the recordset if one was opened.
        On Error GoTo L0

        ' Only the first row of the result is read. With no match, EOF is true and False is
        ' returned without setting any message.
        objRSTC = G_objService.DB_ExecSelectSQL("Select * From TrkCarBill Where TrkCarBillID = " & lKey, False)
        ' EOF on a freshly opened recordset means the key matched no row.
        If objRSTC.EOF Then
            LoadDataFromDB = False
            ' The recordset is closed here because this early exit skips the close at the end of
            ' the success path.
            objRSTC.Close()
            Exit Function
        End If

        ' True is set before the fields are read. A failure at any field jumps to L0, which sets
        ' it back to False.
        LoadDataFromDB = True
        ' Columns are read by name, so their order in the table does not matter, but every name
        ' here must exist in the result or the handler at L0 returns False. CInt rounds halves to
        ' even, for example 2.5 becomes 2 and 3.5 becomes 4. A value outside the Integer range
        ' raises an overflow, which also ends at L0.
        lTrkCarBillID = CInt(G_objService.SB_MyVal(objRSTC.Fields("TrkCarBillID").Value))
        lOrderBillID = CInt(G_objService.SB_MyVal(objRSTC.Fields("OrderBillID").Value))
        ' Each raw field value passes through a service helper before it is stored: SB_MyTrim for
        ' strings, DB_MyDate for dates and SB_MyVal for numbers. The conversion rules for each
        ' type live in those helpers.
        strCarBillSiteNo = G_objService.SB_MyTrim(objRSTC.Fields("CarBillSiteNo").Value)
        lCarBillType = CInt(G_objService.SB_MyVal(objRSTC.Fields("CarBillType").Value))
        lCarBillStatus = CInt(G_objService.SB_MyVal(objRSTC.Fields("CarBillStatus").Value))
        lCarBillInnerType = CInt(G_objService.SB_MyVal(objRSTC.Fields("CarBillInnerType").Value))
        lCarAirSeaType = CInt(G_objService.SB_MyVal(objRSTC.Fields("CarAirSeaType").Value))
        lCarBillOpType = CInt(G_objService.SB_MyVal(objRSTC.Fields("CarBillOpType").Value))
        strCarBillNote = G_objService.SB_MyTrim(objRSTC.Fields("CarBillNote").Value)
        lCarOverFlag = CInt(G_objService.SB_MyVal(objRSTC.Fields("CarOverFlag").Value))
        ' Values go straight into the private fields and the setters are bypassed, so
        ' ChangeObjStatus does not run during a load.
        dtCarOverDate = G_objService.DB_MyDate(objRSTC.Fields("CarOverDate").Value)
        strCarOverPersonNo = G_objService.SB_MyTrim(objRSTC.Fields("CarOverPersonNo").Value)
        strCarBillFlowNo = G_objService.SB_MyTrim(objRSTC.Fields("CarBillFlowNo").Value)
        strCarBillCode = G_objService.SB_MyTrim(objRSTC.Fields("CarBillCode").Value)
        strCarBillBarCode = G_objService.SB_MyTrim(objRSTC.Fields("CarBillBarCode").Value)
        strCarBillLinerNo = G_objService.SB_MyTrim(objRSTC.Fields("CarBillLinerNo").Value)
        lCarBillLinerType = CInt(G_objService.SB_MyVal(objRSTC.Fields("CarBillLinerType").Value))
        strDepartmentNo = G_objService.SB_MyTrim(objRSTC.Fields("DepartmentNo").Value)
        strOpNo = G_objService.SB_MyTrim(objRSTC.Fields("OpNo").Value)
        strTruckCarrierNo = G_objService.SB_MyTrim(objRSTC.Fields("TruckCarrierNo").Value)
        strTruckContact = G_objService.SB_MyTrim(objRSTC.Fields("TruckContact").Value)
        strTruckTel = G_objService.SB_MyTrim(objRSTC.Fields("TruckTel").Value)
        strTruckEmail = G_objService.SB_MyTrim(objRSTC.Fields("TruckEmail").Value)
        strCarCode = G_objService.SB_MyTrim(objRSTC.Fields("CarCode").Value)
        strCarTypeNo = G_objService.SB_MyTrim(objRSTC.Fields("CarTypeNo").Value)
        strCarBodyCode = G_objService.SB_MyTrim(objRSTC.Fields("CarBodyCode").Value)
        strCarSealCode = G_objService.SB_MyTrim(objRSTC.Fields("CarSealCode").Value)
        strLocLoadNo = G_objService.SB_MyTrim(objRSTC.Fields("LocLoadNo").Value)
        strLocDestNo = G_objService.SB_MyTrim(objRSTC.Fields("LocDestNo").Value)
        strDriverNo = G_objService.SB_MyTrim(objRSTC.Fields("DriverNo").Value)
        strDriverMobile = G_objService.SB_MyTrim(objRSTC.Fields("DriverMobile").Value)
        strSubDriverNo = G_objService.SB_MyTrim(objRSTC.Fields("SubDriverNo").Value)
        strEscortNo = G_objService.SB_MyTrim(objRSTC.Fields("EscortNo").Value)
        dtCarPreOutStkDate = G_objService.DB_MyDate(objRSTC.Fields("CarPreOutStkDate").Value)
        strGPSLocation = G_objService.SB_MyTrim(objRSTC.Fields("GPSLocation").Value)
        dtCarPreDepartDate = G_objService.DB_MyDate(objRSTC.Fields("CarPreDepartDate").Value)
        dtCarActDepartDate = G_objService.DB_MyDate(objRSTC.Fields("CarActDepartDate").Value)
        dtCarPreArrDate = G_objService.DB_MyDate(objRSTC.Fields("CarPreArrDate").Value)
        dtCarActArrDate = G_objService.DB_MyDate(objRSTC.Fields("CarActArrDate").Value)
        ' Decimal columns take SB_MyVal's result without CInt, so fractions survive. A stored
        ' 12.75 loads as 12.75, whereas an Integer column holding 12.75 would load as 13.
        cTimeLimitCount = G_objService.SB_MyVal(objRSTC.Fields("TimeLimitCount").Value)
        cDistanceStd = G_objService.SB_MyVal(objRSTC.Fields("DistanceStd").Value)
        cDistanceReal = G_objService.SB_MyVal(objRSTC.Fields("DistanceReal").Value)
        cMeterStart = G_objService.SB_MyVal(objRSTC.Fields("MeterStart").Value)
        cMeterEnd = G_objService.SB_MyVal(objRSTC.Fields("MeterEnd").Value)
        cOilStd = G_objService.SB_MyVal(objRSTC.Fields("OilStd").Value)
        cOilReal = G_objService.SB_MyVal(objRSTC.Fields("OilReal").Value)
        cCarTotalQty = G_objService.SB_MyVal(objRSTC.Fields("CarTotalQty").Value)
        cCarTotalWT = G_objService.SB_MyVal(objRSTC.Fields("CarTotalWT").Value)
        cCarTotalVol = G_objService.SB_MyVal(objRSTC.Fields("CarTotalVol").Value)
        cCarTotalPkg = G_objService.SB_MyVal(objRSTC.Fields("CarTotalPkg").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRSTC.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(objRSTC.Fields("MakingDate").Value)
        lStowageFlag = CInt(G_objService.SB_MyVal(objRSTC.Fields("StowageFlag").Value))
        strStowagePersonNo = G_objService.SB_MyTrim(objRSTC.Fields("StowagePersonNo").Value)
        dtStowageDate = G_objService.DB_MyDate(objRSTC.Fields("StowageDate").Value)
        cUseHourCount = G_objService.SB_MyVal(objRSTC.Fields("UseHourCount").Value)
        lCarRoadType = CInt(G_objService.SB_MyVal(objRSTC.Fields("CarRoadType").Value))
        strCostFeeGrpNo = G_objService.SB_MyTrim(objRSTC.Fields("CostFeeGrpNo").Value)
        lCarType = CInt(G_objService.SB_MyVal(objRSTC.Fields("CarType").Value))
        strDriverName1 = G_objService.SB_MyTrim(objRSTC.Fields("DriverName1").Value)
        strDriverName2 = G_objService.SB_MyTrim(objRSTC.Fields("DriverName2").Value)
        strLoadAddress = G_objService.SB_MyTrim(objRSTC.Fields("LoadAddress").Value)
        strDestAddress = G_objService.SB_MyTrim(objRSTC.Fields("DestAddress").Value)
        dtOPDate = G_objService.DB_MyDate(objRSTC.Fields("OPDate").Value)
        strOPNote = G_objService.SB_MyTrim(objRSTC.Fields("OPNote").Value)
        cCarBillCount = G_objService.SB_MyVal(objRSTC.Fields("CarBillCount").Value)
        cCarArriQty = G_objService.SB_MyVal(objRSTC.Fields("CarArriQty").Value)
        cCarArriPkgQty = G_objService.SB_MyVal(objRSTC.Fields("CarArriPkgQty").Value)
        cCarArriWT = G_objService.SB_MyVal(objRSTC.Fields("CarArriWT").Value)
        cCarArriVol = G_objService.SB_MyVal(objRSTC.Fields("CarArriVol").Value)
        strReceiptCode = G_objService.SB_MyTrim(objRSTC.Fields("ReceiptCode").Value)
        dtReceiptDate = G_objService.DB_MyDate(objRSTC.Fields("ReceiptDate").Value)
        strReceiptPersonNo = G_objService.SB_MyTrim(objRSTC.Fields("ReceiptPersonNo").Value)
        strReceiptNote = G_objService.SB_MyTrim(objRSTC.Fields("ReceiptNote").Value)
        lReceiptType = CInt(G_objService.SB_MyVal(objRSTC.Fields("ReceiptType").Value))
        cCarBillBadQty = G_objService.SB_MyVal(objRSTC.Fields("CarBillBadQty").Value)
        cCarBillBadWT = G_objService.SB_MyVal(objRSTC.Fields("CarBillBadWT").Value)
        cCarBillBadVol = G_objService.SB_MyVal(objRSTC.Fields("CarBillBadVol").Value)
        cCarBillSmallQty = G_objService.SB_MyVal(objRSTC.Fields("CarBillSmallQty").Value)
        cCarBillSmallWT = G_objService.SB_MyVal(objRSTC.Fields("CarBillSmallWT").Value)
        cCarBillSmallVol = G_objService.SB_MyVal(objRSTC.Fields("CarBillSmallVol").Value)
        cCarBillSignQty = G_objService.SB_MyVal(objRSTC.Fields("CarBillSignQty").Value)
        cCarBillSignWT = G_objService.SB_MyVal(objRSTC.Fields("CarBillSignWT").Value)
        cCarBillSignVol = G_objService.SB_MyVal(objRSTC.Fields("CarBillSignVol").Value)
        strDoCarBillCode = G_objService.SB_MyTrim(objRSTC.Fields("DoCarBillCode").Value)
        lReserveFlag = CInt(G_objService.SB_MyVal(objRSTC.Fields("ReserveFlag").Value))
        dtReserveDate = G_objService.DB_MyDate(objRSTC.Fields("ReserveDate").Value)
        strReservePersonNo = G_objService.SB_MyTrim(objRSTC.Fields("ReservePersonNo").Value)
        strReserveNote = G_objService.SB_MyTrim(objRSTC.Fields("ReserveNote").Value)
        strReserveCode = G_objService.SB_MyTrim(objRSTC.Fields("ReserveCode").Value)
        ' This is the last column read. A new column needs a line here, a field, a property, a
        ' reset in ClearData, an assignment in GetUpdateSQL and a matching entry in both lists of
        ' GetInsertSQL.
        lReserveNum = CInt(G_objService.SB_MyVal(objRSTC.Fields("ReserveNum").Value))

        ' Closes the recordset on the success path; the EOF path and L0 close it on theirs.
        objRSTC.Close()
        Exit Function
L0:
        ' objRSTC is still Nothing when DB_ExecSelectSQL itself raised, so the close is guarded.
        If Not objRSTC Is Nothing Then objRSTC.Close()
        ' Fields assigned before the failing one keep their new values. The only caller,
        ' LoadFromDB, clears all of them afterwards.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Every column is written, not only those edited since the load, so the update replaces the
    ''' whole stored row with this object's values. TrkCarBillID is not in the SET list; it serves
    ''' only as the key.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String
        ' SaveToDB builds this text only when the status is Changed. Friend scope lets other code
        ' in the same assembly fetch the text without running it.
        strSQL = "Update TrkCarBill Set "
        ' Numbers are written bare through SB_FormatSQLNumber. For strings the single quotes come
        ' from this code, and the text between them comes from SB_FormatSQLString.
        strSQL = strSQL & "OrderBillID=" & G_objService.SB_FormatSQLNumber(lOrderBillID) & ","
        strSQL = strSQL & "CarBillSiteNo='" & G_objService.SB_FormatSQLString(strCarBillSiteNo) & "',"
        strSQL = strSQL & "CarBillType=" & G_objService.SB_FormatSQLNumber(lCarBillType) & ","
        strSQL = strSQL & "CarBillStatus=" & G_objService.SB_FormatSQLNumber(lCarBillStatus) & ","
        strSQL = strSQL & "CarBillInnerType=" & G_objService.SB_FormatSQLNumber(lCarBillInnerType) & ","
        strSQL = strSQL & "CarAirSeaType=" & G_objService.SB_FormatSQLNumber(lCarAirSeaType) & ","
        strSQL = strSQL & "CarBillOpType=" & G_objService.SB_FormatSQLNumber(lCarBillOpType) & ","
        strSQL = strSQL & "CarBillNote='" & G_objService.SB_FormatSQLString(strCarBillNote) & "',"
        strSQL = strSQL & "CarOverFlag=" & G_objService.SB_FormatSQLNumber(lCarOverFlag) & ","
        ' Dates are sent as quoted text in 24-hour form with whole seconds, so any fraction of a
        ' second is dropped on save and a reloaded date can differ from the one held before. The
        ' empty date set by ClearData goes out as '1900-01-01 00:00:00'.
        strSQL = strSQL & "CarOverDate='" & Format(dtCarOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CarOverPersonNo='" & G_objService.SB_FormatSQLString(strCarOverPersonNo) & "',"
        strSQL = strSQL & "CarBillFlowNo='" & G_objService.SB_FormatSQLString(strCarBillFlowNo) & "',"
        strSQL = strSQL & "CarBillCode='" & G_objService.SB_FormatSQLString(strCarBillCode) & "',"
        strSQL = strSQL & "CarBillBarCode='" & G_objService.SB_FormatSQLString(strCarBillBarCode) & "',"
        strSQL = strSQL & "CarBillLinerNo='" & G_objService.SB_FormatSQLString(strCarBillLinerNo) & "',"
        strSQL = strSQL & "CarBillLinerType=" & G_objService.SB_FormatSQLNumber(lCarBillLinerType) & ","
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "OpNo='" & G_objService.SB_FormatSQLString(strOpNo) & "',"
        strSQL = strSQL & "TruckCarrierNo='" & G_objService.SB_FormatSQLString(strTruckCarrierNo) & "',"
        strSQL = strSQL & "TruckContact='" & G_objService.SB_FormatSQLString(strTruckContact) & "',"
        strSQL = strSQL & "TruckTel='" & G_objService.SB_FormatSQLString(strTruckTel) & "',"
        strSQL = strSQL & "TruckEmail='" & G_objService.SB_FormatSQLString(strTruckEmail) & "',"
        strSQL = strSQL & "CarCode='" & G_objService.SB_FormatSQLString(strCarCode) & "',"
        strSQL = strSQL & "CarTypeNo='" & G_objService.SB_FormatSQLString(strCarTypeNo) & "',"
        strSQL = strSQL & "CarBodyCode='" & G_objService.SB_FormatSQLString(strCarBodyCode) & "',"
        strSQL = strSQL & "CarSealCode='" & G_objService.SB_FormatSQLString(strCarSealCode) & "',"
        strSQL = strSQL & "LocLoadNo='" & G_objService.SB_FormatSQLString(strLocLoadNo) & "',"
        strSQL = strSQL & "LocDestNo='" & G_objService.SB_FormatSQLString(strLocDestNo) & "',"
        strSQL = strSQL & "DriverNo='" & G_objService.SB_FormatSQLString(strDriverNo) & "',"
        strSQL = strSQL & "DriverMobile='" & G_objService.SB_FormatSQLString(strDriverMobile) & "',"
        strSQL = strSQL & "SubDriverNo='" & G_objService.SB_FormatSQLString(strSubDriverNo) & "',"
        strSQL = strSQL & "EscortNo='" & G_objService.SB_FormatSQLString(strEscortNo) & "',"
        ' MM is the month and mm the minutes, and HH is the 24-hour clock. For example, 2:05:09 PM
        ' on the cleared date is written '1900-01-01 14:05:09'.
        strSQL = strSQL & "CarPreOutStkDate='" & Format(dtCarPreOutStkDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "GPSLocation='" & G_objService.SB_FormatSQLString(strGPSLocation) & "',"
        strSQL = strSQL & "CarPreDepartDate='" & Format(dtCarPreDepartDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CarActDepartDate='" & Format(dtCarActDepartDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CarPreArrDate='" & Format(dtCarPreArrDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CarActArrDate='" & Format(dtCarActArrDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' Decimal values such as 12.75 go out through the same number helper as the Integer
        ' fields.
        strSQL = strSQL & "TimeLimitCount=" & G_objService.SB_FormatSQLNumber(cTimeLimitCount) & ","
        strSQL = strSQL & "DistanceStd=" & G_objService.SB_FormatSQLNumber(cDistanceStd) & ","
        strSQL = strSQL & "DistanceReal=" & G_objService.SB_FormatSQLNumber(cDistanceReal) & ","
        strSQL = strSQL & "MeterStart=" & G_objService.SB_FormatSQLNumber(cMeterStart) & ","
        strSQL = strSQL & "MeterEnd=" & G_objService.SB_FormatSQLNumber(cMeterEnd) & ","
        strSQL = strSQL & "OilStd=" & G_objService.SB_FormatSQLNumber(cOilStd) & ","
        strSQL = strSQL & "OilReal=" & G_objService.SB_FormatSQLNumber(cOilReal) & ","
        strSQL = strSQL & "CarTotalQty=" & G_objService.SB_FormatSQLNumber(cCarTotalQty) & ","
        strSQL = strSQL & "CarTotalWT=" & G_objService.SB_FormatSQLNumber(cCarTotalWT) & ","
        strSQL = strSQL & "CarTotalVol=" & G_objService.SB_FormatSQLNumber(cCarTotalVol) & ","
        strSQL = strSQL & "CarTotalPkg=" & G_objService.SB_FormatSQLNumber(cCarTotalPkg) & ","
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "StowageFlag=" & G_objService.SB_FormatSQLNumber(lStowageFlag) & ","
        strSQL = strSQL & "StowagePersonNo='" & G_objService.SB_FormatSQLString(strStowagePersonNo) & "',"
        strSQL = strSQL & "StowageDate='" & Format(dtStowageDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "UseHourCount=" & G_objService.SB_FormatSQLNumber(cUseHourCount) & ","
        strSQL = strSQL & "CarRoadType=" & G_objService.SB_FormatSQLNumber(lCarRoadType) & ","
        strSQL = strSQL & "CostFeeGrpNo='" & G_objService.SB_FormatSQLString(strCostFeeGrpNo) & "',"
        strSQL = strSQL & "CarType=" & G_objService.SB_FormatSQLNumber(lCarType) & ","
        strSQL = strSQL & "DriverName1='" & G_objService.SB_FormatSQLString(strDriverName1) & "',"
        strSQL = strSQL & "DriverName2='" & G_objService.SB_FormatSQLString(strDriverName2) & "',"
        strSQL = strSQL & "LoadAddress='" & G_objService.SB_FormatSQLString(strLoadAddress) & "',"
        strSQL = strSQL & "DestAddress='" & G_objService.SB_FormatSQLString(strDestAddress) & "',"
        strSQL = strSQL & "OPDate='" & Format(dtOPDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OPNote='" & G_objService.SB_FormatSQLString(strOPNote) & "',"
        strSQL = strSQL & "CarBillCount=" & G_objService.SB_FormatSQLNumber(cCarBillCount) & ","
        strSQL = strSQL & "CarArriQty=" & G_objService.SB_FormatSQLNumber(cCarArriQty) & ","
        strSQL = strSQL & "CarArriPkgQty=" & G_objService.SB_FormatSQLNumber(cCarArriPkgQty) & ","
        strSQL = strSQL & "CarArriWT=" & G_objService.SB_FormatSQLNumber(cCarArriWT) & ","
        strSQL = strSQL & "CarArriVol=" & G_objService.SB_FormatSQLNumber(cCarArriVol) & ","
        strSQL = strSQL & "ReceiptCode='" & G_objService.SB_FormatSQLString(strReceiptCode) & "',"
        strSQL = strSQL & "ReceiptDate='" & Format(dtReceiptDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ReceiptPersonNo='" & G_objService.SB_FormatSQLString(strReceiptPersonNo) & "',"
        strSQL = strSQL & "ReceiptNote='" & G_objService.SB_FormatSQLString(strReceiptNote) & "',"
        strSQL = strSQL & "ReceiptType=" & G_objService.SB_FormatSQLNumber(lReceiptType) & ","
        strSQL = strSQL & "CarBillBadQty=" & G_objService.SB_FormatSQLNumber(cCarBillBadQty) & ","
        strSQL = strSQL & "CarBillBadWT=" & G_objService.SB_FormatSQLNumber(cCarBillBadWT) & ","
        strSQL = strSQL & "CarBillBadVol=" & G_objService.SB_FormatSQLNumber(cCarBillBadVol) & ","
        strSQL = strSQL & "CarBillSmallQty=" & G_objService.SB_FormatSQLNumber(cCarBillSmallQty) & ","
        strSQL = strSQL & "CarBillSmallWT=" & G_objService.SB_FormatSQLNumber(cCarBillSmallWT) & ","
        strSQL = strSQL & "CarBillSmallVol=" & G_objService.SB_FormatSQLNumber(cCarBillSmallVol) & ","
        strSQL = strSQL & "CarBillSignQty=" & G_objService.SB_FormatSQLNumber(cCarBillSignQty) & ","
        strSQL = strSQL & "CarBillSignWT=" & G_objService.SB_FormatSQLNumber(cCarBillSignWT) & ","
        strSQL = strSQL & "CarBillSignVol=" & G_objService.SB_FormatSQLNumber(cCarBillSignVol) & ","
        strSQL = strSQL & "DoCarBillCode='" & G_objService.SB_FormatSQLString(strDoCarBillCode) & "',"
        strSQL = strSQL & "ReserveFlag=" & G_objService.SB_FormatSQLNumber(lReserveFlag) & ","
        strSQL = strSQL & "ReserveDate='" & Format(dtReserveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ReservePersonNo='" & G_objService.SB_FormatSQLString(strReservePersonNo) & "',"
        strSQL = strSQL & "ReserveNote='" & G_objService.SB_FormatSQLString(strReserveNote) & "',"
        strSQL = strSQL & "ReserveCode='" & G_objService.SB_FormatSQLString(strReserveCode) & "',"
        ' The last assignment has no trailing comma. A column appended after it needs a comma
        ' here, and the WHERE text below starts with a space so the two pieces join.
        strSQL = strSQL & "ReserveNum=" & G_objService.SB_FormatSQLNumber(lReserveNum) & ""
        ' The WHERE clause uses the current lTrkCarBillID, and its setter does not mark the object
        ' changed. Assigning TrkCarBillID and then saving a changed object updates whichever row
        ' has that ID. With ID -1, no row inserted through this class can match, since an insert
        ' only succeeds with a positive ID.
        strSQL = strSQL & " Where TrkCarBillID=" & lTrkCarBillID

        ' Returns only the statement text. SaveToDB runs it by passing it to DB_ExecUpdateSQL.
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' TrkCarBillID is left out so the database assigns it, and SaveToDB reads it back through
    ''' DB_GetInsertID. The column list and the Values list are paired by position. A column added,
    ''' removed or moved in one list must change at the same place in the other, or values land in
    ''' the wrong columns or the statement fails on a count mismatch.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String
        ' The text is built by appending one piece per line, so the columns can be compared line
        ' by line with GetUpdateSQL and LoadDataFromDB.
        strSQL = "Insert Into TrkCarBill ("
        ' The 90 columns follow the same order as the fields in LoadDataFromDB and GetUpdateSQL,
        ' one for each field except the ID. Only here does position decide which value goes where.
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "CarBillSiteNo,"
        strSQL = strSQL & "CarBillType,"
        strSQL = strSQL & "CarBillStatus,"
        strSQL = strSQL & "CarBillInnerType,"
        strSQL = strSQL & "CarAirSeaType,"
        strSQL = strSQL & "CarBillOpType,"
        strSQL = strSQL & "CarBillNote,"
        strSQL = strSQL & "CarOverFlag,"
        strSQL = strSQL & "CarOverDate,"
        strSQL = strSQL & "CarOverPersonNo,"
        strSQL = strSQL & "CarBillFlowNo,"
        strSQL = strSQL & "CarBillCode,"
        strSQL = strSQL & "CarBillBarCode,"
        strSQL = strSQL & "CarBillLinerNo,"
        strSQL = strSQL & "CarBillLinerType,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "OpNo,"
        strSQL = strSQL & "TruckCarrierNo,"
        strSQL = strSQL & "TruckContact,"
        strSQL = strSQL & "TruckTel,"
        strSQL = strSQL & "TruckEmail,"
        strSQL = strSQL & "CarCode,"
        strSQL = strSQL & "CarTypeNo,"
        strSQL = strSQL & "CarBodyCode,"
        strSQL = strSQL & "CarSealCode,"
        strSQL = strSQL & "LocLoadNo,"
        strSQL = strSQL & "LocDestNo,"
        strSQL = strSQL & "DriverNo,"
        strSQL = strSQL & "DriverMobile,"
        strSQL = strSQL & "SubDriverNo,"
        strSQL = strSQL & "EscortNo,"
        strSQL = strSQL & "CarPreOutStkDate,"
        strSQL = strSQL & "GPSLocation,"
        strSQL = strSQL & "CarPreDepartDate,"
        strSQL = strSQL & "CarActDepartDate,"
        strSQL = strSQL & "CarPreArrDate,"
        strSQL = strSQL & "CarActArrDate,"
        strSQL = strSQL & "TimeLimitCount,"
        strSQL = strSQL & "DistanceStd,"
        strSQL = strSQL & "DistanceReal,"
        strSQL = strSQL & "MeterStart,"
        strSQL = strSQL & "MeterEnd,"
        strSQL = strSQL & "OilStd,"
        strSQL = strSQL & "OilReal,"
        strSQL = strSQL & "CarTotalQty,"
        strSQL = strSQL & "CarTotalWT,"
        strSQL = strSQL & "CarTotalVol,"
        strSQL = strSQL & "CarTotalPkg,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "StowageFlag,"
        strSQL = strSQL & "StowagePersonNo,"
        strSQL = strSQL & "StowageDate,"
        strSQL = strSQL & "UseHourCount,"
        strSQL = strSQL & "CarRoadType,"
        strSQL = strSQL & "CostFeeGrpNo,"
        strSQL = strSQL & "CarType,"
        strSQL = strSQL & "DriverName1,"
        strSQL = strSQL & "DriverName2,"
        strSQL = strSQL & "LoadAddress,"
        strSQL = strSQL & "DestAddress,"
        strSQL = strSQL & "OPDate,"
        strSQL = strSQL & "OPNote,"
        strSQL = strSQL & "CarBillCount,"
        strSQL = strSQL & "CarArriQty,"
        strSQL = strSQL & "CarArriPkgQty,"
        strSQL = strSQL & "CarArriWT,"
        strSQL = strSQL & "CarArriVol,"
        strSQL = strSQL & "ReceiptCode,"
        strSQL = strSQL & "ReceiptDate,"
        strSQL = strSQL & "ReceiptPersonNo,"
        strSQL = strSQL & "ReceiptNote,"
        strSQL = strSQL & "ReceiptType,"
        strSQL = strSQL & "CarBillBadQty,"
        strSQL = strSQL & "CarBillBadWT,"
        strSQL = strSQL & "CarBillBadVol,"
        strSQL = strSQL & "CarBillSmallQty,"
        strSQL = strSQL & "CarBillSmallWT,"
        strSQL = strSQL & "CarBillSmallVol,"
        strSQL = strSQL & "CarBillSignQty,"
        strSQL = strSQL & "CarBillSignWT,"
        strSQL = strSQL & "CarBillSignVol,"
        strSQL = strSQL & "DoCarBillCode,"
        strSQL = strSQL & "ReserveFlag,"
        strSQL = strSQL & "ReserveDate,"
        strSQL = strSQL & "ReservePersonNo,"
        strSQL = strSQL & "ReserveNote,"
        strSQL = strSQL & "ReserveCode,"
        ' The last column has no trailing comma; a column appended after it needs one here and a
        ' matching value at the end of the Values list.
        strSQL = strSQL & "ReserveNum"
        ' From here each value matches the column at the same position in the list above. Strings
        ' go through SB_FormatSQLString inside single quotes, numbers are written bare, and dates
        ' are quoted text.
        strSQL = strSQL & ") Values("
        ' First value, paired with OrderBillID. The Values list also has 90 entries, one per
        ' column above.
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lOrderBillID) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarBillSiteNo) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lCarBillType) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lCarBillStatus) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lCarBillInnerType) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lCarAirSeaType) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lCarBillOpType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarBillNote) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lCarOverFlag) & ","
        ' Dates use the same format string as in GetUpdateSQL, so a value saved by insert or by
        ' update is sent in the same form.
        strSQL = strSQL & "'" & Format(dtCarOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarOverPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarBillFlowNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarBillCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarBillBarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarBillLinerNo) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lCarBillLinerType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOpNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCarrierNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckContact) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarTypeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarBodyCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarSealCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocLoadNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocDestNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDriverNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDriverMobile) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubDriverNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEscortNo) & "',"
        strSQL = strSQL & "'" & Format(dtCarPreOutStkDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGPSLocation) & "',"
        strSQL = strSQL & "'" & Format(dtCarPreDepartDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCarActDepartDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCarPreArrDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCarActArrDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTimeLimitCount) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cDistanceStd) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cDistanceReal) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cMeterStart) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cMeterEnd) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cOilStd) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cOilReal) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCarTotalQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCarTotalWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCarTotalVol) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCarTotalPkg) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lStowageFlag) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStowagePersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtStowageDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cUseHourCount) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lCarRoadType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCostFeeGrpNo) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lCarType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDriverName1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDriverName2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestAddress) & "',"
        strSQL = strSQL & "'" & Format(dtOPDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOPNote) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCarBillCount) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCarArriQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCarArriPkgQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCarArriWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCarArriVol) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReceiptCode) & "',"
        strSQL = strSQL & "'" & Format(dtReceiptDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReceiptPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReceiptNote) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lReceiptType) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCarBillBadQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCarBillBadWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCarBillBadVol) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCarBillSmallQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCarBillSmallWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCarBillSmallVol) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCarBillSignQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCarBillSignWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCarBillSignVol) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDoCarBillCode) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lReserveFlag) & ","
        strSQL = strSQL & "'" & Format(dtReserveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReservePersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReserveNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReserveCode) & "',"
        ' The last value has no trailing comma, to match the last column in the list above.
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lReserveNum) & ""
        ' The statement ends here without any clause that returns the new key; SaveToDB gets it
        ' from DB_GetInsertID.
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function
#End Region


#Region "內部函数及处理事件"
    ''' <summary>
    ''' Resets every field to its empty value and the object to New with ID -1, so whatever is
    ''' saved after a clear is treated as a new record. strErrorMsg is not touched.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' The fields below are assigned directly, not through the properties. ChangeObjStatus
        ' therefore does not run during a clear, and the status set here stays New.
        lObjStatus = SysObjStatusConstants.SysObjStatusNew

        ' -1 is the value that LoadFromDB, CopyFromDB and Delete read as no row held when they are
        ' called without a key.
        lTrkCarBillID = -1
        ' The empty OrderBillID is -1, while the other integer fields reset to 0. Both are saved
        ' as they stand.
        lOrderBillID = -1
        ' Strings reset to the empty string rather than Nothing. The setters treat the two alike,
        ' so assigning either afterwards is not a change.
        strCarBillSiteNo = ""
        lCarBillType = 0
        lCarBillStatus = 0
        lCarBillInnerType = 0
        lCarAirSeaType = 0
        lCarBillOpType = 0
        strCarBillNote = ""
        lCarOverFlag = 0
        ' Dates that were never set hold 1900-01-01 and are saved with that value, not left empty
        ' in the database.
        dtCarOverDate = CDate("1900-01-01")
        strCarOverPersonNo = ""
        strCarBillFlowNo = ""
        strCarBillCode = ""
        strCarBillBarCode = ""
        strCarBillLinerNo = ""
        lCarBillLinerType = 0
        strDepartmentNo = ""
        strOpNo = ""
        strTruckCarrierNo = ""
        strTruckContact = ""
        strTruckTel = ""
        strTruckEmail = ""
        strCarCode = ""
        strCarTypeNo = ""
        strCarBodyCode = ""
        strCarSealCode = ""
        strLocLoadNo = ""
        strLocDestNo = ""
        strDriverNo = ""
        strDriverMobile = ""
        strSubDriverNo = ""
        strEscortNo = ""
        dtCarPreOutStkDate = CDate("1900-01-01")
        strGPSLocation = ""
        dtCarPreDepartDate = CDate("1900-01-01")
        dtCarActDepartDate = CDate("1900-01-01")
        dtCarPreArrDate = CDate("1900-01-01")
        dtCarActArrDate = CDate("1900-01-01")
        ' Decimal fields reset to 0. A record saved without ever setting them sends 0 for each
        ' through SB_FormatSQLNumber.
        cTimeLimitCount = 0
        cDistanceStd = 0
        cDistanceReal = 0
        cMeterStart = 0
        cMeterEnd = 0
        cOilStd = 0
        cOilReal = 0
        cCarTotalQty = 0
        cCarTotalWT = 0
        cCarTotalVol = 0
        cCarTotalPkg = 0
        strMakingPersonNo = ""
        dtMakingDate = CDate("1900-01-01")
        lStowageFlag = 0
        strStowagePersonNo = ""
        dtStowageDate = CDate("1900-01-01")
        cUseHourCount = 0
        lCarRoadType = 0
        strCostFeeGrpNo = ""
        lCarType = 0
        strDriverName1 = ""
        strDriverName2 = ""
        strLoadAddress = ""
        strDestAddress = ""
        dtOPDate = CDate("1900-01-01")
        strOPNote = ""
        cCarBillCount = 0
        cCarArriQty = 0
        cCarArriPkgQty = 0
        cCarArriWT = 0
        cCarArriVol = 0
        strReceiptCode = ""
        dtReceiptDate = CDate("1900-01-01")
        strReceiptPersonNo = ""
        strReceiptNote = ""
        lReceiptType = 0
        cCarBillBadQty = 0
        cCarBillBadWT = 0
        cCarBillBadVol = 0
        cCarBillSmallQty = 0
        cCarBillSmallWT = 0
        cCarBillSmallVol = 0
        cCarBillSignQty = 0
        cCarBillSignWT = 0
        cCarBillSignVol = 0
        strDoCarBillCode = ""
        lReserveFlag = 0
        dtReserveDate = CDate("1900-01-01")
        strReservePersonNo = ""
        strReserveNote = ""
        strReserveCode = ""
        ' This is the last reset. A field added without a reset here would keep its old value
        ' after a clear, a failed load or a delete, and a later insert would carry it.
        lReserveNum = 0
    End Sub

    Private Sub SetDefaultNew()
        ' The only caller is the constructor, and it passes the default argument explicitly.
        ClearData(False)
    End Sub


    ''' <summary>
    ''' Only Loaded moves to Changed. A new object stays New, so edits made before the
    ''' first save still end in an insert. Deleted is left as it is, and SaveToDB refuses that
    ''' state.
    ''' </summary>
    Private Sub ChangeObjStatus()
        ' Every property setter except those of TrkCarBillID, ObjStatus and ErrorMessage calls
        ' this, and only after the value has really changed.
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusNew
                'status = new do nothing
            Case SysObjStatusConstants.SysObjStatusChanged
                'do nothing is already changed
            Case SysObjStatusConstants.SysObjStatusLoaded
                ' Apart from the ObjStatus setter, this is the only place a Loaded object becomes
                ' Changed.
                lObjStatus = SysObjStatusConstants.SysObjStatusChanged
            Case SysObjStatusConstants.SysObjStatusDeleted
                'do nothing
        End Select
    End Sub


#End Region
End Class
