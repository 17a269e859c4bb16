Imports AWSysBase.SysConst

''' <summary>
''' One TrkCargoItem row, tracked by ObjStatus. New is inserted on save, Changed is updated, and
''' Loaded is already stored. Field edits through the properties move Loaded to Changed.
''' </summary>
Public Class TrkCargoItem
    Inherits AWSysBase.SysBaseCargo
    '*******************************************************************
    '   处理TrkCargoItem表的类
    '*******************************************************************
    Dim lObjStatus As SysObjStatusConstants ' 对象状态   新增 Or 修改后--对应数据库状态
    ''' <summary>
    ''' The fixed messages in LoadFromDB, SaveToDB and Delete replace any earlier text in this
    ''' field. Every error handler then appends the result of ErrorToString. ClearData leaves this
    ''' field alone.
    ''' </summary>
    Dim strErrorMsg As String '错误信息

    ''' <summary>
    ''' The primary key of the row. -1 while the row is not saved.
    ''' </summary>
    Dim lTrkCargoItemID As Integer
    ''' <summary>
    ''' ClearData sets this link to -1, not 0, and does the same for lRailwayID and lOutPreMainID.
    ''' GetInsertSQL and GetUpdateSQL write the stored value as it is. A row saved without these
    ''' links set therefore carries the cleared value in those columns.
    ''' </summary>
    Dim lOrderBillID As Integer
    Dim strTrkCargoNo As String
    Dim strTrkCargoName As String
    Dim strCargoItemRow As String
    ''' <summary>
    ''' The Decimal fields are cleared to 0 and filled from SB_MyVal on load. Their setters compare
    ''' by value, so 12.0 and 12.00 count as equal and do not mark a Loaded object as Changed.
    ''' </summary>
    Dim cCargoItemQty As Decimal
    Dim cCargoItemWT As Decimal
    Dim cCargoItemVol As Decimal
    Dim cCargoItemPkgQty As Decimal
    Dim strCargoItemPackage As String
    Dim cCargoItemPerWT As Decimal
    Dim cCargoItemLen As Decimal
    Dim cCargoItemWid As Decimal
    Dim cCargoItemHei As Decimal
    Dim cCargoItemPerVol As Decimal
    Dim strCargoItemNote As String
    Dim strCargoItemStyleNo As String
    Dim strCargoItemCodeNo As String
    Dim cCargoItemPri As Decimal
    Dim cCargoItemAmount As Decimal
    Dim cCargoItemPlanQty As Decimal
    Dim cCargoItemOverQty As Decimal
    Dim cCargoItemBadQty As Decimal
    Dim cCargoItemLostQty As Decimal
    Dim cCargoItemRefuseQty As Decimal
    ''' <summary>
    ''' SaveToDB does not fill in MakingDate, LatestDate or any other date. Each is stored exactly
    ''' as the caller assigned it, or as the cleared date if it was never assigned.
    ''' </summary>
    Dim dtMakingDate As Date
    Dim strMakingPersonNo As String
    Dim dtLatestDate As Date
    Dim strLatestPersonNo As String
    Dim cCargoItemGetQty As Decimal
    ''' <summary>
    ''' ClearData sets this field to 0, not -1. CargoItemType and CargoItemWagonArriveType follow
    ''' the same 0 rule, unlike the link IDs.
    ''' </summary>
    Dim lDangerousLevel As Integer
    Dim cPageNumber As Decimal
    Dim strUnNo As String
    Dim lCargoItemType As Integer
    Dim strMaterialNumbers As String
    Dim lRailwayID As Integer
    Dim cCargoItemBadWT As Decimal
    Dim cCargoItemBadVol As Decimal
    Dim strItemShipperNo As String
    Dim strItemShipperPersonNo As String
    Dim strItemActShipperName As String
    Dim strItemShipperTel As String
    Dim strItemShipperFax As String
    Dim strItemLoadProvinceNo As String
    Dim strItemLoadCityNo As String
    Dim strItemLoadAreaNo As String
    Dim strItemShipper As String
    Dim strConsigneeNo As String
    Dim strConsigneePersonNo As String
    Dim strActConsignee As String
    Dim strConsigneeTel As String
    Dim strConsigneeFax As String
    Dim strDestProvinceNo As String
    Dim strDestCityNo As String
    Dim strDestAreaNo As String
    Dim strConsignee As String
    Dim cCargoItemSmallQty As Decimal
    Dim cCargoItemSmallWT As Decimal
    Dim cCargoItemSmallVol As Decimal
    Dim lCargoItemWagonArriveType As Integer
    Dim lOutPreMainID As Integer
    ''' <summary>
    ''' The signed quantity, weight and volume are Double, while the other quantities are Decimal.
    ''' </summary>
    Dim dCargoItemSignQty As Double
    Dim dCargoItemSignWT As Double
    Dim dCargoItemSignVol As Double
    Dim dtCargoItemSignDate As Date
    Dim dtRailWayStationDate As Date

    ''' <summary>
    ''' A new object starts as a cleared row: key -1, status New.
    ''' </summary>
    Public Sub New()
        ' The constructor does not set G_objService. The database methods use whatever service
        ' SetService last stored. A fresh object can still be filled through its properties, and
        ' SaveToDB will insert it because its status is New.
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is stored only when it reports a live connection. Otherwise the previous
    ''' G_objService is kept and False is returned. Every database method here uses G_objService.
    ''' </summary>
    Public Function SetService(ByVal objSvc As AWSysBase.SysServer) As Boolean
        ' objSvc must not be Nothing. DB_IsConnect is called on it directly, and this method has
        ' no On Error, so a Nothing argument raises a NullReferenceException in the caller.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' Reading this before SaveToDB shows which path the save takes. New gives an insert, Changed
    ''' gives an update keyed by TrkCargoItemID, and Loaded sends no statement. Any other value
    ''' makes SaveToDB fail with the object-status message.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' This sets the status directly, without the rules in ChangeObjStatus. Setting Loaded on
            ' an edited object makes SaveToDB skip it. Setting New on a loaded one makes it
            ' insert a duplicate with a new key.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigning an empty string here is the way to start over. Otherwise the text from several
    ''' failed calls stays joined together in what this property returns.
    ''' </summary>
    Public Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property

    Public Property TrkCargoItemID() As Integer
        Get
            Return lTrkCargoItemID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other properties, changing the key does not mark the object as changed.
            ' The key decides which row UpdateSQL, LoadFromDB and Delete act on.
            lTrkCargoItemID = Value
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' Each setter marks the object as changed only when the value really differs.
            ' Assigning the same value keeps a Loaded object Loaded, so SaveToDB sends nothing.
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrkCargoNo() As String
        Get
            Return strTrkCargoNo
        End Get
        Set(ByVal Value As String)
            ' For strings, VB treats Nothing as equal to "". Assigning Nothing to an empty field
            ' leaves the field and the status unchanged.
            If strTrkCargoNo <> Value Then
                strTrkCargoNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrkCargoName() As String
        Get
            Return strTrkCargoName
        End Get
        Set(ByVal Value As String)
            If strTrkCargoName <> Value Then
                strTrkCargoName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' CargoItemRow is held as text, so no numeric ordering or range is applied to it by this
    ''' class.
    ''' </summary>
    Public Property CargoItemRow() As String
        Get
            Return strCargoItemRow
        End Get
        Set(ByVal Value As String)
            If strCargoItemRow <> Value Then
                strCargoItemRow = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemQty() As Decimal
        Get
            Return cCargoItemQty
        End Get
        Set(ByVal Value As Decimal)
            ' Example: a loaded row with quantity 5.0 set to 5.00 stays Loaded. Set to 5.01, it
            ' moves to Changed and its next SaveToDB sends an update.
            If cCargoItemQty <> Value Then
                cCargoItemQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemWT() As Decimal
        Get
            Return cCargoItemWT
        End Get
        Set(ByVal Value As Decimal)
            If cCargoItemWT <> Value Then
                cCargoItemWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemVol() As Decimal
        Get
            Return cCargoItemVol
        End Get
        Set(ByVal Value As Decimal)
            If cCargoItemVol <> Value Then
                cCargoItemVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemPkgQty() As Decimal
        Get
            Return cCargoItemPkgQty
        End Get
        Set(ByVal Value As Decimal)
            If cCargoItemPkgQty <> Value Then
                cCargoItemPkgQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemPackage() As String
        Get
            Return strCargoItemPackage
        End Get
        Set(ByVal Value As String)
            If strCargoItemPackage <> Value Then
                strCargoItemPackage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemPerWT() As Decimal
        Get
            Return cCargoItemPerWT
        End Get
        Set(ByVal Value As Decimal)
            ' No setter recomputes a related value. Changing CargoItemPerWT leaves CargoItemWT as
            ' it was. Changing CargoItemLen, CargoItemWid or CargoItemHei leaves CargoItemPerVol
            ' and CargoItemVol untouched.
            If cCargoItemPerWT <> Value Then
                cCargoItemPerWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemLen() As Decimal
        Get
            Return cCargoItemLen
        End Get
        Set(ByVal Value As Decimal)
            If cCargoItemLen <> Value Then
                cCargoItemLen = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemWid() As Decimal
        Get
            Return cCargoItemWid
        End Get
        Set(ByVal Value As Decimal)
            If cCargoItemWid <> Value Then
                cCargoItemWid = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemHei() As Decimal
        Get
            Return cCargoItemHei
        End Get
        Set(ByVal Value As Decimal)
            If cCargoItemHei <> Value Then
                cCargoItemHei = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemPerVol() As Decimal
        Get
            Return cCargoItemPerVol
        End Get
        Set(ByVal Value As Decimal)
            If cCargoItemPerVol <> Value Then
                cCargoItemPerVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemNote() As String
        Get
            Return strCargoItemNote
        End Get
        Set(ByVal Value As String)
            If strCargoItemNote <> Value Then
                strCargoItemNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemStyleNo() As String
        Get
            Return strCargoItemStyleNo
        End Get
        Set(ByVal Value As String)
            If strCargoItemStyleNo <> Value Then
                strCargoItemStyleNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemCodeNo() As String
        Get
            Return strCargoItemCodeNo
        End Get
        Set(ByVal Value As String)
            If strCargoItemCodeNo <> Value Then
                strCargoItemCodeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemPri() As Decimal
        Get
            Return cCargoItemPri
        End Get
        Set(ByVal Value As Decimal)
            ' CargoItemAmount is not derived from CargoItemPri and CargoItemQty here. A price
            ' change leaves the stored amount as it was until a caller assigns a new one.
            If cCargoItemPri <> Value Then
                cCargoItemPri = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemAmount() As Decimal
        Get
            Return cCargoItemAmount
        End Get
        Set(ByVal Value As Decimal)
            If cCargoItemAmount <> Value Then
                cCargoItemAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemPlanQty() As Decimal
        Get
            Return cCargoItemPlanQty
        End Get
        Set(ByVal Value As Decimal)
            ' The plan, over, bad, lost, refuse and get quantities are separate fields. The class
            ' applies no check that they add up to or stay below CargoItemQty.
            If cCargoItemPlanQty <> Value Then
                cCargoItemPlanQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemOverQty() As Decimal
        Get
            Return cCargoItemOverQty
        End Get
        Set(ByVal Value As Decimal)
            If cCargoItemOverQty <> Value Then
                cCargoItemOverQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemBadQty() As Decimal
        Get
            Return cCargoItemBadQty
        End Get
        Set(ByVal Value As Decimal)
            If cCargoItemBadQty <> Value Then
                cCargoItemBadQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemLostQty() As Decimal
        Get
            Return cCargoItemLostQty
        End Get
        Set(ByVal Value As Decimal)
            If cCargoItemLostQty <> Value Then
                cCargoItemLostQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemRefuseQty() As Decimal
        Get
            Return cCargoItemRefuseQty
        End Get
        Set(ByVal Value As Decimal)
            If cCargoItemRefuseQty <> Value Then
                cCargoItemRefuseQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Date equality compares the full value, fractions of a second included. A value that
            ' differs only in milliseconds marks a Loaded object as Changed, yet the update writes
            ' the same second-precision text for both values.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestDate() As Date
        Get
            Return dtLatestDate
        End Get
        Set(ByVal Value As Date)
            ' SaveToDB does not stamp LatestDate or LatestPersonNo. A caller that wants them
            ' current must assign them before saving. On a Loaded object, that assignment alone is
            ' enough to make it Changed.
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestPersonNo() As String
        Get
            Return strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemGetQty() As Decimal
        Get
            Return cCargoItemGetQty
        End Get
        Set(ByVal Value As Decimal)
            If cCargoItemGetQty <> Value Then
                cCargoItemGetQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DangerousLevel() As Integer
        Get
            Return lDangerousLevel
        End Get
        Set(ByVal Value As Integer)
            ' DangerousLevel, CargoItemType and CargoItemWagonArriveType accept any Integer,
            ' negatives included. No range is checked, and whatever is stored is written on the
            ' next save.
            If lDangerousLevel <> Value Then
                lDangerousLevel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PageNumber() As Decimal
        Get
            Return cPageNumber
        End Get
        Set(ByVal Value As Decimal)
            If cPageNumber <> Value Then
                cPageNumber = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UnNo() As String
        Get
            Return strUnNo
        End Get
        Set(ByVal Value As String)
            If strUnNo <> Value Then
                strUnNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemType() As Integer
        Get
            Return lCargoItemType
        End Get
        Set(ByVal Value As Integer)
            If lCargoItemType <> Value Then
                lCargoItemType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MaterialNumbers() As String
        Get
            Return strMaterialNumbers
        End Get
        Set(ByVal Value As String)
            If strMaterialNumbers <> Value Then
                strMaterialNumbers = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RailwayID() As Integer
        Get
            Return lRailwayID
        End Get
        Set(ByVal Value As Integer)
            ' A cleared object already holds -1 here, so assigning -1 changes nothing. Assigning 0
            ' stores 0. Both are written as stored.
            If lRailwayID <> Value Then
                lRailwayID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemBadWT() As Decimal
        Get
            Return cCargoItemBadWT
        End Get
        Set(ByVal Value As Decimal)
            If cCargoItemBadWT <> Value Then
                cCargoItemBadWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemBadVol() As Decimal
        Get
            Return cCargoItemBadVol
        End Get
        Set(ByVal Value As Decimal)
            If cCargoItemBadVol <> Value Then
                cCargoItemBadVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemShipperNo() As String
        Get
            Return strItemShipperNo
        End Get
        Set(ByVal Value As String)
            If strItemShipperNo <> Value Then
                strItemShipperNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemShipperPersonNo() As String
        Get
            Return strItemShipperPersonNo
        End Get
        Set(ByVal Value As String)
            If strItemShipperPersonNo <> Value Then
                strItemShipperPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemActShipperName() As String
        Get
            Return strItemActShipperName
        End Get
        Set(ByVal Value As String)
            If strItemActShipperName <> Value Then
                strItemActShipperName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemShipperTel() As String
        Get
            Return strItemShipperTel
        End Get
        Set(ByVal Value As String)
            If strItemShipperTel <> Value Then
                strItemShipperTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemShipperFax() As String
        Get
            Return strItemShipperFax
        End Get
        Set(ByVal Value As String)
            If strItemShipperFax <> Value Then
                strItemShipperFax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemLoadProvinceNo() As String
        Get
            Return strItemLoadProvinceNo
        End Get
        Set(ByVal Value As String)
            ' The load province, city and area codes are independent strings. Nothing checks that
            ' they agree with each other or with ItemShipperNo. The destination codes are handled
            ' the same way.
            If strItemLoadProvinceNo <> Value Then
                strItemLoadProvinceNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemLoadCityNo() As String
        Get
            Return strItemLoadCityNo
        End Get
        Set(ByVal Value As String)
            If strItemLoadCityNo <> Value Then
                strItemLoadCityNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemLoadAreaNo() As String
        Get
            Return strItemLoadAreaNo
        End Get
        Set(ByVal Value As String)
            If strItemLoadAreaNo <> Value Then
                strItemLoadAreaNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemShipper() As String
        Get
            Return strItemShipper
        End Get
        Set(ByVal Value As String)
            If strItemShipper <> Value Then
                strItemShipper = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConsigneeNo() As String
        Get
            Return strConsigneeNo
        End Get
        Set(ByVal Value As String)
            If strConsigneeNo <> Value Then
                strConsigneeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConsigneePersonNo() As String
        Get
            Return strConsigneePersonNo
        End Get
        Set(ByVal Value As String)
            If strConsigneePersonNo <> Value Then
                strConsigneePersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ActConsignee() As String
        Get
            Return strActConsignee
        End Get
        Set(ByVal Value As String)
            If strActConsignee <> Value Then
                strActConsignee = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConsigneeTel() As String
        Get
            Return strConsigneeTel
        End Get
        Set(ByVal Value As String)
            If strConsigneeTel <> Value Then
                strConsigneeTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConsigneeFax() As String
        Get
            Return strConsigneeFax
        End Get
        Set(ByVal Value As String)
            If strConsigneeFax <> Value Then
                strConsigneeFax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DestProvinceNo() As String
        Get
            Return strDestProvinceNo
        End Get
        Set(ByVal Value As String)
            If strDestProvinceNo <> Value Then
                strDestProvinceNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DestCityNo() As String
        Get
            Return strDestCityNo
        End Get
        Set(ByVal Value As String)
            If strDestCityNo <> Value Then
                strDestCityNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DestAreaNo() As String
        Get
            Return strDestAreaNo
        End Get
        Set(ByVal Value As String)
            If strDestAreaNo <> Value Then
                strDestAreaNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Consignee() As String
        Get
            Return strConsignee
        End Get
        Set(ByVal Value As String)
            If strConsignee <> Value Then
                strConsignee = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemSmallQty() As Decimal
        Get
            Return cCargoItemSmallQty
        End Get
        Set(ByVal Value As Decimal)
            If cCargoItemSmallQty <> Value Then
                cCargoItemSmallQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemSmallWT() As Decimal
        Get
            Return cCargoItemSmallWT
        End Get
        Set(ByVal Value As Decimal)
            If cCargoItemSmallWT <> Value Then
                cCargoItemSmallWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemSmallVol() As Decimal
        Get
            Return cCargoItemSmallVol
        End Get
        Set(ByVal Value As Decimal)
            If cCargoItemSmallVol <> Value Then
                cCargoItemSmallVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemWagonArriveType() As Integer
        Get
            Return lCargoItemWagonArriveType
        End Get
        Set(ByVal Value As Integer)
            If lCargoItemWagonArriveType <> Value Then
                lCargoItemWagonArriveType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreMainID() As Integer
        Get
            Return lOutPreMainID
        End Get
        Set(ByVal Value As Integer)
            ' Like OrderBillID, this is cleared to -1. Assigning -1 to a cleared object leaves
            ' both the field and the status as they are.
            If lOutPreMainID <> Value Then
                lOutPreMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemSignQty() As Double
        Get
            Return dCargoItemSignQty
        End Get
        Set(ByVal Value As Double)
            ' For Double, NaN is never equal to itself, so assigning NaN marks the object as
            ' changed every time.
            If dCargoItemSignQty <> Value Then
                dCargoItemSignQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemSignWT() As Double
        Get
            Return dCargoItemSignWT
        End Get
        Set(ByVal Value As Double)
            ' The Double sign fields compare exactly. A value that prints the same but differs in
            ' its last binary digit, such as 0.1 + 0.2 against 0.3, marks a Loaded object as
            ' Changed.
            If dCargoItemSignWT <> Value Then
                dCargoItemSignWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemSignVol() As Double
        Get
            Return dCargoItemSignVol
        End Get
        Set(ByVal Value As Double)
            If dCargoItemSignVol <> Value Then
                dCargoItemSignVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoItemSignDate() As Date
        Get
            Return dtCargoItemSignDate
        End Get
        Set(ByVal Value As Date)
            If dtCargoItemSignDate <> Value Then
                dtCargoItemSignDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RailWayStationDate() As Date
        Get
            Return dtRailWayStationDate
        End Get
        Set(ByVal Value As Date)
            If dtRailWayStationDate <> Value Then
                dtRailWayStationDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads one row by key into this object. On success the status is Loaded and the key is the
    ''' one read. On any failure after a key is found, the object is left cleared as a New row.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '3、从数据库中获取数据=======================================
        '   输入：lKey--关键值
        On Error GoTo LoadFromDBError '捕捉到错误

        ' A negative or missing key means "reload my own row". On a new or cleared object the key
        ' is -1, so the function returns False at once. It does not clear the fields and does not
        ' touch the error message.
        If (lKey < 0) Then
            ' Example: an object loaded as row 42 and then edited can call LoadFromDB() with no
            ' argument. That rereads row 42 and drops the unsaved edits.
            lKey = lTrkCargoItemID '使用show加载本对象
        End If
        If (lKey < 0) Then Return False

        ' Every path below returns False unless it reaches the success branch, which sets True.
        LoadFromDB = False

        '判断数据库有无联结
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB also returns False when no row has the key. That case is handled like
            ' a database error: everything is cleared through ClearData, and only the text from
            ' ErrorToString is added to the error message.
            If (LoadDataFromDB(lKey) = False) Then GoTo LoadFromDBError 'LoadDataFromDB加载数据出错
            ' LoadDataFromDB has already read TrkCargoItemID from the row. This assignment gives
            ' it the requested key, which is the same number for a matched row.
            lTrkCargoItemID = lKey
            LoadFromDB = True
        Else
            ' This assignment replaces any earlier message instead of adding to it. The handler
            ' then appends to it.
            strErrorMsg = "没有数据库联结!"
            GoTo LoadFromDBError
        End If

        ' The status is set to Loaded only after the fields were read directly into the private
        ' variables. Going through the properties would have called ChangeObjStatus on every
        ' field.
        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded  'True 代表该变量源于数据库

        ' Leaving here keeps a successful load from falling into the handler, which would run
        ' ClearData and undo the load.
        Exit Function

LoadFromDBError:

        ' After a failed load the object is reset to an empty new row (key -1, status New).
        ' Values set before the call are lost.
        ClearData()
        ' Error text is added to what is already there, never replaced. Messages build up across
        ' failed calls until a caller resets ErrorMessage. ErrorToString adds the text of the
        ' current runtime error, if there is one.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Turns this object into an unsaved copy of a stored row. After a True result, the fields hold
    ''' the row's values, the key is -1 and the status is New. The next SaveToDB then inserts a
    ''' second row with its own key. This function has no On Error of its own, and the database work
    ''' happens inside LoadFromDB.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '2'从数据库中获取  ==================================
        '   输入： lKey--关键值
        If (lKey < 0) Then
            lKey = lTrkCargoItemID
        End If
        If (lKey < 0) Then
            ' With no key at all, this returns False without touching the fields or the error
            ' message.
            CopyFromDB = False
        ElseIf ((lKey = lTrkCargoItemID) And (lObjStatus = SysObjStatusConstants.SysObjStatusLoaded)) Then
            lTrkCargoItemID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        ElseIf (LoadFromDB(lKey)) Then
            ' Setting the key to -1 marks the loaded values as not yet saved. GetInsertSQL leaves
            ' the key column out, so the database gives the copy its own key on save.
            lTrkCargoItemID = -1   '使得数据可以insert到数据库
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            ' A Changed object with the same key also reaches this branch through LoadFromDB. Its
            ' unsaved edits are replaced by the stored values before the copy is made.
            CopyFromDB = True
        Else 'LoadFromDB加载数据出错
            ' When LoadFromDB fails, it has already cleared this object and added its error text,
            ' so the earlier field values are gone.
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' Writes the object back according to its status. Every successful path ends with the status
    ''' Loaded.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        '1save to database ===============================
        On Error GoTo SaveToDBError  '捕捉到错误，退出函数

        Dim strSQL As String

        ' The connection is checked on every save. A service that SetService accepted earlier can
        ' still report no connection here, and then the save fails with the no-connection message.
        If (G_objService.DB_IsConnect()) Then
            ' The status chooses the statement. New inserts, Changed updates by the current
            ' key, and Loaded does nothing and returns True, so saving twice writes only once.
            ' Deleted, or any other value, is refused with an error.
            Select Case (lObjStatus)
                ' New covers a fresh object, a copy made by CopyFromDB, and an object reset by
                ' ClearData, Delete or a failed LoadFromDB.
                Case SysObjStatusConstants.SysObjStatusNew
                    ' The insert carries every field as currently stored. For an object that was
                    ' never filled in, that means the -1 links, zero quantities and cleared dates.
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID returns the key of the new row, and it is stored at once. If
                    ' the result is zero or negative, the status stays New, so the next
                    ' SaveToDB tries the insert again. In that case lTrkCargoItemID holds the
                    ' failed value, not -1.
                    lTrkCargoItemID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Example: DB_GetInsertID returns 105, so the key becomes 105 and the object
                    ' is Loaded. Later edits then update row 105.
                    If (lTrkCargoItemID > 0) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo SaveToDBError
                    End If

                Case SysObjStatusConstants.SysObjStatusChanged
                    ' The update always sends all 65 non-key columns. A change made elsewhere to a
                    ' column this object never touched is overwritten by the value it held since
                    ' load.
                    strSQL = GetUpdateSQL()
                    ' The row is matched only by lTrkCargoItemID. The status becomes Loaded only when
                    ' the update reports success, so a failed update can be saved again later.
                    If (G_objService.DB_ExecUpdateSQL(strSQL, False)) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo SaveToDBError
                    End If
                ' Loaded means there is nothing to write. True is returned without sending any
                ' statement, even if the row has since changed or gone in the database.
                Case SysObjStatusConstants.SysObjStatusLoaded
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo SaveToDBError
            End Select
        Else
            ' As in LoadFromDB, this fixed message replaces earlier text before the handler
            ' appends to it.
            strErrorMsg = "没有数据库联结!"
            GoTo SaveToDBError
        End If

        ' Leaving here keeps a successful save from passing through the handler and appending to
        ' the error text.
        Exit Function

SaveToDBError:
        ' Like the other error paths, this adds to strErrorMsg. The object's status and fields are
        ' left as they were before the save.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes the row with the given key, or this object's own row when no key is given. The
    ''' status is not consulted. Any key of zero or more is sent to the database, even if this
    ''' object never loaded that row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        '4、删除本条记录=======================================
        '   输入： lKey--关键值
        On Error GoTo DeleteError

        If (lKey < 0) Then
            lKey = lTrkCargoItemID
        End If

        ' With no key given and a cleared object (key -1), nothing is sent to the database.
        If (lKey < 0) Then
            Delete = False
            ' This message replaces earlier text. The path exits directly and does not pass
            ' through DeleteError, so nothing is appended.
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Dim strSQL As String  '临时字符串

        Delete = False

        If (G_objService.DB_IsConnect()) Then
            ' Example: with lKey 42, the statement is "Delete From TrkCargoItem Where
            ' TrkCargoItemID= 42". lKey is an Integer known here to be zero or more, so only
            ' digits are joined into the text.
            strSQL = "Delete From TrkCargoItem Where TrkCargoItemID= " & lKey
            If (G_objService.DB_ExecUpdateSQL(strSQL, False)) Then
                ' This New status is at once repeated by ClearData below, which also sets the key
                ' to -1.
                lObjStatus = SysObjStatusConstants.SysObjStatusNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo DeleteError
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo DeleteError
        End If

        ' This runs after any successful delete, even when lKey names a row other than this
        ' object's own. All fields are wiped, the key becomes -1 and the status becomes New.
        ' If the delete fails, the error path is taken and the fields are kept.
        ClearData()
        Exit Function

DeleteError:
        ' Appends to the fixed message set just before the jump, or to whatever text was there
        ' when a runtime error was raised.
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Copies one row straight into the private fields and bypasses the setters, so ChangeObjStatus
    ''' never runs. LoadFromDB sets the status afterwards. The result is True only when a row was
    ''' found and every column was read without error.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo LoadDataError

        Dim rsTmp As ADODB.Recordset

        ' The row is read by column name below, so the table's column order does not matter. All
        ' 66 names must exist, though. A missing name raises an ADO error, which is caught at
        ' LoadDataError.
        rsTmp = G_objService.DB_ExecSelectSQL("Select * From TrkCargoItem Where TrkCargoItemID = " & lKey, False)

        ' No matching row returns False without any error text of its own. The fields keep their
        ' previous values until the caller clears them.
        If (rsTmp.EOF) Then
            LoadDataFromDB = False
            rsTmp.Close()
            Exit Function
        End If

        ' True is set before the copy starts, and the handler sets it back to False if a later
        ' read fails. By then the fields read before the failing one already hold this row's
        ' values. The ClearData in LoadFromDB is what discards them.
        LoadDataFromDB = True

        ' 经过加载后，保存前的数值到对象中
        lTrkCargoItemID = G_objService.SB_MyVal(rsTmp.Fields("TrkCargoItemID").Value)
        lOrderBillID = G_objService.SB_MyVal(rsTmp.Fields("OrderBillID").Value)
        ' Text columns go through SB_MyTrim, numeric columns through SB_MyVal and date columns
        ' through DB_MyDate. Each gets the raw ADO field value, which is DBNull for a NULL column.
        strTrkCargoNo = G_objService.SB_MyTrim(rsTmp.Fields("TrkCargoNo").Value)
        strTrkCargoName = G_objService.SB_MyTrim(rsTmp.Fields("TrkCargoName").Value)
        strCargoItemRow = G_objService.SB_MyTrim(rsTmp.Fields("CargoItemRow").Value)
        cCargoItemQty = G_objService.SB_MyVal(rsTmp.Fields("CargoItemQty").Value)
        cCargoItemWT = G_objService.SB_MyVal(rsTmp.Fields("CargoItemWT").Value)
        cCargoItemVol = G_objService.SB_MyVal(rsTmp.Fields("CargoItemVol").Value)
        cCargoItemPkgQty = G_objService.SB_MyVal(rsTmp.Fields("CargoItemPkgQty").Value)
        strCargoItemPackage = G_objService.SB_MyTrim(rsTmp.Fields("CargoItemPackage").Value)
        cCargoItemPerWT = G_objService.SB_MyVal(rsTmp.Fields("CargoItemPerWT").Value)
        cCargoItemLen = G_objService.SB_MyVal(rsTmp.Fields("CargoItemLen").Value)
        cCargoItemWid = G_objService.SB_MyVal(rsTmp.Fields("CargoItemWid").Value)
        cCargoItemHei = G_objService.SB_MyVal(rsTmp.Fields("CargoItemHei").Value)
        cCargoItemPerVol = G_objService.SB_MyVal(rsTmp.Fields("CargoItemPerVol").Value)
        strCargoItemNote = G_objService.SB_MyTrim(rsTmp.Fields("CargoItemNote").Value)
        strCargoItemStyleNo = G_objService.SB_MyTrim(rsTmp.Fields("CargoItemStyleNo").Value)
        strCargoItemCodeNo = G_objService.SB_MyTrim(rsTmp.Fields("CargoItemCodeNo").Value)
        cCargoItemPri = G_objService.SB_MyVal(rsTmp.Fields("CargoItemPri").Value)
        cCargoItemAmount = G_objService.SB_MyVal(rsTmp.Fields("CargoItemAmount").Value)
        cCargoItemPlanQty = G_objService.SB_MyVal(rsTmp.Fields("CargoItemPlanQty").Value)
        cCargoItemOverQty = G_objService.SB_MyVal(rsTmp.Fields("CargoItemOverQty").Value)
        cCargoItemBadQty = G_objService.SB_MyVal(rsTmp.Fields("CargoItemBadQty").Value)
        cCargoItemLostQty = G_objService.SB_MyVal(rsTmp.Fields("CargoItemLostQty").Value)
        cCargoItemRefuseQty = G_objService.SB_MyVal(rsTmp.Fields("CargoItemRefuseQty").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTmp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rsTmp.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("LatestPersonNo").Value)
        cCargoItemGetQty = G_objService.SB_MyVal(rsTmp.Fields("CargoItemGetQty").Value)
        lDangerousLevel = G_objService.SB_MyVal(rsTmp.Fields("DangerousLevel").Value)
        cPageNumber = G_objService.SB_MyVal(rsTmp.Fields("PageNumber").Value)
        strUnNo = G_objService.SB_MyTrim(rsTmp.Fields("UnNo").Value)
        lCargoItemType = G_objService.SB_MyVal(rsTmp.Fields("CargoItemType").Value)
        strMaterialNumbers = G_objService.SB_MyTrim(rsTmp.Fields("MaterialNumbers").Value)
        lRailwayID = G_objService.SB_MyVal(rsTmp.Fields("RailwayID").Value)
        cCargoItemBadWT = G_objService.SB_MyVal(rsTmp.Fields("CargoItemBadWT").Value)
        cCargoItemBadVol = G_objService.SB_MyVal(rsTmp.Fields("CargoItemBadVol").Value)
        strItemShipperNo = G_objService.SB_MyTrim(rsTmp.Fields("ItemShipperNo").Value)
        strItemShipperPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("ItemShipperPersonNo").Value)
        strItemActShipperName = G_objService.SB_MyTrim(rsTmp.Fields("ItemActShipperName").Value)
        strItemShipperTel = G_objService.SB_MyTrim(rsTmp.Fields("ItemShipperTel").Value)
        strItemShipperFax = G_objService.SB_MyTrim(rsTmp.Fields("ItemShipperFax").Value)
        strItemLoadProvinceNo = G_objService.SB_MyTrim(rsTmp.Fields("ItemLoadProvinceNo").Value)
        strItemLoadCityNo = G_objService.SB_MyTrim(rsTmp.Fields("ItemLoadCityNo").Value)
        strItemLoadAreaNo = G_objService.SB_MyTrim(rsTmp.Fields("ItemLoadAreaNo").Value)
        strItemShipper = G_objService.SB_MyTrim(rsTmp.Fields("ItemShipper").Value)
        strConsigneeNo = G_objService.SB_MyTrim(rsTmp.Fields("ConsigneeNo").Value)
        strConsigneePersonNo = G_objService.SB_MyTrim(rsTmp.Fields("ConsigneePersonNo").Value)
        strActConsignee = G_objService.SB_MyTrim(rsTmp.Fields("ActConsignee").Value)
        strConsigneeTel = G_objService.SB_MyTrim(rsTmp.Fields("ConsigneeTel").Value)
        strConsigneeFax = G_objService.SB_MyTrim(rsTmp.Fields("ConsigneeFax").Value)
        strDestProvinceNo = G_objService.SB_MyTrim(rsTmp.Fields("DestProvinceNo").Value)
        strDestCityNo = G_objService.SB_MyTrim(rsTmp.Fields("DestCityNo").Value)
        strDestAreaNo = G_objService.SB_MyTrim(rsTmp.Fields("DestAreaNo").Value)
        strConsignee = G_objService.SB_MyTrim(rsTmp.Fields("Consignee").Value)
        cCargoItemSmallQty = G_objService.SB_MyVal(rsTmp.Fields("CargoItemSmallQty").Value)
        cCargoItemSmallWT = G_objService.SB_MyVal(rsTmp.Fields("CargoItemSmallWT").Value)
        cCargoItemSmallVol = G_objService.SB_MyVal(rsTmp.Fields("CargoItemSmallVol").Value)
        lCargoItemWagonArriveType = G_objService.SB_MyVal(rsTmp.Fields("CargoItemWagonArriveType").Value)
        lOutPreMainID = G_objService.SB_MyVal(rsTmp.Fields("OutPreMainID").Value)
        ' The sign quantity, weight and volume are held as Double. A stored decimal such as 0.1 is
        ' kept as the nearest binary fraction, not as an exact decimal.
        dCargoItemSignQty = G_objService.SB_MyVal(rsTmp.Fields("CargoItemSignQty").Value)
        dCargoItemSignWT = G_objService.SB_MyVal(rsTmp.Fields("CargoItemSignWT").Value)
        dCargoItemSignVol = G_objService.SB_MyVal(rsTmp.Fields("CargoItemSignVol").Value)
        dtCargoItemSignDate = G_objService.DB_MyDate(rsTmp.Fields("CargoItemSignDate").Value)
        dtRailWayStationDate = G_objService.DB_MyDate(rsTmp.Fields("RailWayStationDate").Value)

        ' The recordset is closed on both the found and the not-found path. The handler also
        ' closes it when one was assigned.
        rsTmp.Close()
        Exit Function

LoadDataError:
        ' rsTmp stays Nothing when DB_ExecSelectSQL raised before returning. The check keeps the
        ' handler from raising a second error on Close.
        If Not rsTmp Is Nothing Then rsTmp.Close()

        ' LoadFromDB's handler appends to this text again after this function returns False.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' This builds the statement without running it. The current key must be the key of an existing
    ''' row.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        ' Example: for a row loaded with key 42, the result has the form "Update TrkCargoItem Set
        ' OrderBillID=…,…,RailWayStationDate='…' Where TrkCargoItemID=42".
        Dim strSQL As String

        ' Every column except the key is rewritten, whether it changed or not. Each Set item ends
        ' with a comma except the last one (RailWayStationDate). If you add a column, move that
        ' rule along with it.
        strSQL = "Update TrkCargoItem Set "
        ' Integer links go through the same SB_FormatSQLNumber call as the Decimal and Double
        ' fields, and no quotes are put around the result.
        strSQL = strSQL & "OrderBillID=" & G_objService.SB_FormatSQLNumber(lOrderBillID) & ","
        ' Each text value is placed between single quotes after SB_FormatSQLString, so each text
        ' column receives a quoted literal.
        strSQL = strSQL & "TrkCargoNo='" & G_objService.SB_FormatSQLString(strTrkCargoNo) & "',"
        strSQL = strSQL & "TrkCargoName='" & G_objService.SB_FormatSQLString(strTrkCargoName) & "',"
        strSQL = strSQL & "CargoItemRow='" & G_objService.SB_FormatSQLString(strCargoItemRow) & "',"
        ' Decimal and Double values are turned into text by SB_FormatSQLNumber, which always
        ' writes a point and a plain minus sign, whatever the current culture.
        strSQL = strSQL & "CargoItemQty=" & G_objService.SB_FormatSQLNumber(cCargoItemQty) & ","
        strSQL = strSQL & "CargoItemWT=" & G_objService.SB_FormatSQLNumber(cCargoItemWT) & ","
        strSQL = strSQL & "CargoItemVol=" & G_objService.SB_FormatSQLNumber(cCargoItemVol) & ","
        strSQL = strSQL & "CargoItemPkgQty=" & G_objService.SB_FormatSQLNumber(cCargoItemPkgQty) & ","
        strSQL = strSQL & "CargoItemPackage='" & G_objService.SB_FormatSQLString(strCargoItemPackage) & "',"
        strSQL = strSQL & "CargoItemPerWT=" & G_objService.SB_FormatSQLNumber(cCargoItemPerWT) & ","
        strSQL = strSQL & "CargoItemLen=" & G_objService.SB_FormatSQLNumber(cCargoItemLen) & ","
        strSQL = strSQL & "CargoItemWid=" & G_objService.SB_FormatSQLNumber(cCargoItemWid) & ","
        strSQL = strSQL & "CargoItemHei=" & G_objService.SB_FormatSQLNumber(cCargoItemHei) & ","
        strSQL = strSQL & "CargoItemPerVol=" & G_objService.SB_FormatSQLNumber(cCargoItemPerVol) & ","
        strSQL = strSQL & "CargoItemNote='" & G_objService.SB_FormatSQLString(strCargoItemNote) & "',"
        strSQL = strSQL & "CargoItemStyleNo='" & G_objService.SB_FormatSQLString(strCargoItemStyleNo) & "',"
        strSQL = strSQL & "CargoItemCodeNo='" & G_objService.SB_FormatSQLString(strCargoItemCodeNo) & "',"
        strSQL = strSQL & "CargoItemPri=" & G_objService.SB_FormatSQLNumber(cCargoItemPri) & ","
        strSQL = strSQL & "CargoItemAmount=" & G_objService.SB_FormatSQLNumber(cCargoItemAmount) & ","
        strSQL = strSQL & "CargoItemPlanQty=" & G_objService.SB_FormatSQLNumber(cCargoItemPlanQty) & ","
        strSQL = strSQL & "CargoItemOverQty=" & G_objService.SB_FormatSQLNumber(cCargoItemOverQty) & ","
        strSQL = strSQL & "CargoItemBadQty=" & G_objService.SB_FormatSQLNumber(cCargoItemBadQty) & ","
        strSQL = strSQL & "CargoItemLostQty=" & G_objService.SB_FormatSQLNumber(cCargoItemLostQty) & ","
        strSQL = strSQL & "CargoItemRefuseQty=" & G_objService.SB_FormatSQLNumber(cCargoItemRefuseQty) & ","
        ' Dates are written to the second, so milliseconds are lost. A cleared date is written as
        ' 1900-01-01 00:00:00.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "CargoItemGetQty=" & G_objService.SB_FormatSQLNumber(cCargoItemGetQty) & ","
        strSQL = strSQL & "DangerousLevel=" & G_objService.SB_FormatSQLNumber(lDangerousLevel) & ","
        strSQL = strSQL & "PageNumber=" & G_objService.SB_FormatSQLNumber(cPageNumber) & ","
        strSQL = strSQL & "UnNo='" & G_objService.SB_FormatSQLString(strUnNo) & "',"
        strSQL = strSQL & "CargoItemType=" & G_objService.SB_FormatSQLNumber(lCargoItemType) & ","
        strSQL = strSQL & "MaterialNumbers='" & G_objService.SB_FormatSQLString(strMaterialNumbers) & "',"
        strSQL = strSQL & "RailwayID=" & G_objService.SB_FormatSQLNumber(lRailwayID) & ","
        strSQL = strSQL & "CargoItemBadWT=" & G_objService.SB_FormatSQLNumber(cCargoItemBadWT) & ","
        strSQL = strSQL & "CargoItemBadVol=" & G_objService.SB_FormatSQLNumber(cCargoItemBadVol) & ","
        strSQL = strSQL & "ItemShipperNo='" & G_objService.SB_FormatSQLString(strItemShipperNo) & "',"
        strSQL = strSQL & "ItemShipperPersonNo='" & G_objService.SB_FormatSQLString(strItemShipperPersonNo) & "',"
        strSQL = strSQL & "ItemActShipperName='" & G_objService.SB_FormatSQLString(strItemActShipperName) & "',"
        strSQL = strSQL & "ItemShipperTel='" & G_objService.SB_FormatSQLString(strItemShipperTel) & "',"
        strSQL = strSQL & "ItemShipperFax='" & G_objService.SB_FormatSQLString(strItemShipperFax) & "',"
        strSQL = strSQL & "ItemLoadProvinceNo='" & G_objService.SB_FormatSQLString(strItemLoadProvinceNo) & "',"
        strSQL = strSQL & "ItemLoadCityNo='" & G_objService.SB_FormatSQLString(strItemLoadCityNo) & "',"
        strSQL = strSQL & "ItemLoadAreaNo='" & G_objService.SB_FormatSQLString(strItemLoadAreaNo) & "',"
        strSQL = strSQL & "ItemShipper='" & G_objService.SB_FormatSQLString(strItemShipper) & "',"
        strSQL = strSQL & "ConsigneeNo='" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSQL = strSQL & "ConsigneePersonNo='" & G_objService.SB_FormatSQLString(strConsigneePersonNo) & "',"
        strSQL = strSQL & "ActConsignee='" & G_objService.SB_FormatSQLString(strActConsignee) & "',"
        strSQL = strSQL & "ConsigneeTel='" & G_objService.SB_FormatSQLString(strConsigneeTel) & "',"
        strSQL = strSQL & "ConsigneeFax='" & G_objService.SB_FormatSQLString(strConsigneeFax) & "',"
        strSQL = strSQL & "DestProvinceNo='" & G_objService.SB_FormatSQLString(strDestProvinceNo) & "',"
        strSQL = strSQL & "DestCityNo='" & G_objService.SB_FormatSQLString(strDestCityNo) & "',"
        strSQL = strSQL & "DestAreaNo='" & G_objService.SB_FormatSQLString(strDestAreaNo) & "',"
        strSQL = strSQL & "Consignee='" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strSQL = strSQL & "CargoItemSmallQty=" & G_objService.SB_FormatSQLNumber(cCargoItemSmallQty) & ","
        strSQL = strSQL & "CargoItemSmallWT=" & G_objService.SB_FormatSQLNumber(cCargoItemSmallWT) & ","
        strSQL = strSQL & "CargoItemSmallVol=" & G_objService.SB_FormatSQLNumber(cCargoItemSmallVol) & ","
        strSQL = strSQL & "CargoItemWagonArriveType=" & G_objService.SB_FormatSQLNumber(lCargoItemWagonArriveType) & ","
        strSQL = strSQL & "OutPreMainID=" & G_objService.SB_FormatSQLNumber(lOutPreMainID) & ","
        strSQL = strSQL & "CargoItemSignQty=" & G_objService.SB_FormatSQLNumber(dCargoItemSignQty) & ","
        strSQL = strSQL & "CargoItemSignWT=" & G_objService.SB_FormatSQLNumber(dCargoItemSignWT) & ","
        strSQL = strSQL & "CargoItemSignVol=" & G_objService.SB_FormatSQLNumber(dCargoItemSignVol) & ","
        strSQL = strSQL & "CargoItemSignDate='" & Format(dtCargoItemSignDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "RailWayStationDate='" & Format(dtRailWayStationDate, "yyyy-MM-dd HH:mm:ss") & "'"
        ' The key is used only in Where and is never written to the row. An object whose key is -1
        ' matches no row.
        strSQL = strSQL & " Where TrkCargoItemID=" & lTrkCargoItemID

        ' Only SaveToDB runs this text, and only when the status is Changed.
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' This builds the statement without running it. The current key is ignored.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        ' The key column is left out, so the database assigns it. The column list and the value
        ' list below must keep the same count and the same order. A shift puts values into the
        ' wrong columns, or the statement is rejected.
        strSQL = "Insert Into TrkCargoItem ("
        ' There are 65 columns here and 65 values below. They are the same non-key columns, in the
        ' same order, as in GetUpdateSQL. A column added to one statement must also be added to
        ' the other, to LoadDataFromDB and to ClearData.
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "TrkCargoNo,"
        strSQL = strSQL & "TrkCargoName,"
        strSQL = strSQL & "CargoItemRow,"
        strSQL = strSQL & "CargoItemQty,"
        strSQL = strSQL & "CargoItemWT,"
        strSQL = strSQL & "CargoItemVol,"
        strSQL = strSQL & "CargoItemPkgQty,"
        strSQL = strSQL & "CargoItemPackage,"
        strSQL = strSQL & "CargoItemPerWT,"
        strSQL = strSQL & "CargoItemLen,"
        strSQL = strSQL & "CargoItemWid,"
        strSQL = strSQL & "CargoItemHei,"
        strSQL = strSQL & "CargoItemPerVol,"
        strSQL = strSQL & "CargoItemNote,"
        strSQL = strSQL & "CargoItemStyleNo,"
        strSQL = strSQL & "CargoItemCodeNo,"
        strSQL = strSQL & "CargoItemPri,"
        strSQL = strSQL & "CargoItemAmount,"
        strSQL = strSQL & "CargoItemPlanQty,"
        strSQL = strSQL & "CargoItemOverQty,"
        strSQL = strSQL & "CargoItemBadQty,"
        strSQL = strSQL & "CargoItemLostQty,"
        strSQL = strSQL & "CargoItemRefuseQty,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "CargoItemGetQty,"
        strSQL = strSQL & "DangerousLevel,"
        strSQL = strSQL & "PageNumber,"
        strSQL = strSQL & "UnNo,"
        strSQL = strSQL & "CargoItemType,"
        strSQL = strSQL & "MaterialNumbers,"
        strSQL = strSQL & "RailwayID,"
        strSQL = strSQL & "CargoItemBadWT,"
        strSQL = strSQL & "CargoItemBadVol,"
        strSQL = strSQL & "ItemShipperNo,"
        strSQL = strSQL & "ItemShipperPersonNo,"
        strSQL = strSQL & "ItemActShipperName,"
        strSQL = strSQL & "ItemShipperTel,"
        strSQL = strSQL & "ItemShipperFax,"
        strSQL = strSQL & "ItemLoadProvinceNo,"
        strSQL = strSQL & "ItemLoadCityNo,"
        strSQL = strSQL & "ItemLoadAreaNo,"
        strSQL = strSQL & "ItemShipper,"
        strSQL = strSQL & "ConsigneeNo,"
        strSQL = strSQL & "ConsigneePersonNo,"
        strSQL = strSQL & "ActConsignee,"
        strSQL = strSQL & "ConsigneeTel,"
        strSQL = strSQL & "ConsigneeFax,"
        strSQL = strSQL & "DestProvinceNo,"
        strSQL = strSQL & "DestCityNo,"
        strSQL = strSQL & "DestAreaNo,"
        strSQL = strSQL & "Consignee,"
        strSQL = strSQL & "CargoItemSmallQty,"
        strSQL = strSQL & "CargoItemSmallWT,"
        strSQL = strSQL & "CargoItemSmallVol,"
        strSQL = strSQL & "CargoItemWagonArriveType,"
        strSQL = strSQL & "OutPreMainID,"
        strSQL = strSQL & "CargoItemSignQty,"
        strSQL = strSQL & "CargoItemSignWT,"
        strSQL = strSQL & "CargoItemSignVol,"
        strSQL = strSQL & "CargoItemSignDate,"
        ' The last column has no trailing comma. A column appended after it needs a comma added
        ' here.
        strSQL = strSQL & "RailWayStationDate"
        ' The values below follow the column list above one for one. Text values are passed
        ' through SB_FormatSQLString and wrapped in single quotes. Numbers are added as they are.
        strSQL = strSQL & ") Values("
        ' Position n in this list fills column n above. For example, the fifth value,
        ' cCargoItemQty, goes to CargoItemQty, which is the fifth column.
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lOrderBillID) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTrkCargoNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTrkCargoName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoItemRow) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCargoItemQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCargoItemWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCargoItemVol) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCargoItemPkgQty) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoItemPackage) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCargoItemPerWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCargoItemLen) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCargoItemWid) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCargoItemHei) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCargoItemPerVol) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoItemNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoItemStyleNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoItemCodeNo) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCargoItemPri) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCargoItemAmount) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCargoItemPlanQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCargoItemOverQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCargoItemBadQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCargoItemLostQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCargoItemRefuseQty) & ","
        ' Dates use the same second-precision text as in GetUpdateSQL, so an inserted row and an
        ' updated row store a date the same way.
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCargoItemGetQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lDangerousLevel) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cPageNumber) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUnNo) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lCargoItemType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMaterialNumbers) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lRailwayID) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCargoItemBadWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCargoItemBadVol) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemShipperNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemShipperPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemActShipperName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemShipperTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemShipperFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemLoadProvinceNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemLoadCityNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemLoadAreaNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemShipper) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneePersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strActConsignee) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestProvinceNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestCityNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestAreaNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCargoItemSmallQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCargoItemSmallWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cCargoItemSmallVol) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lCargoItemWagonArriveType) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lOutPreMainID) & ","
        ' The three Double sign values are formatted by the same SB_FormatSQLNumber call as the
        ' Decimal values.
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(dCargoItemSignQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(dCargoItemSignWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(dCargoItemSignVol) & ","
        strSQL = strSQL & "'" & Format(dtCargoItemSignDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtRailWayStationDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & ")"

        ' SaveToDB passes this text to DB_GetInsertID, which returns the key the database
        ' assigned.
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' This resets the object to an unsaved new row. Key-like links (OrderBillID, RailwayID,
    ''' OutPreMainID) become -1, quantities become 0, text becomes "", and dates become 1900-01-01.
    ''' The next SaveToDB will therefore insert.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '2)清除数据=======================================

        lObjStatus = SysObjStatusConstants.SysObjStatusNew

        ' -1 is the "not saved" key that LoadFromDB, CopyFromDB and Delete look for.
        lTrkCargoItemID = -1
        ' ClearData writes the private fields directly, not through the setters. ChangeObjStatus
        ' never runs, so the status set above stays New.
        lOrderBillID = -1
        strTrkCargoNo = ""
        strTrkCargoName = ""
        strCargoItemRow = ""
        ' Every field is reset here. SaveToDB on a cleared object with nothing filled in would
        ' insert a row of zeros, empty strings, -1 links and cleared dates.
        cCargoItemQty = 0
        cCargoItemWT = 0
        cCargoItemVol = 0
        cCargoItemPkgQty = 0
        strCargoItemPackage = ""
        cCargoItemPerWT = 0
        cCargoItemLen = 0
        cCargoItemWid = 0
        cCargoItemHei = 0
        cCargoItemPerVol = 0
        strCargoItemNote = ""
        strCargoItemStyleNo = ""
        strCargoItemCodeNo = ""
        cCargoItemPri = 0
        cCargoItemAmount = 0
        cCargoItemPlanQty = 0
        cCargoItemOverQty = 0
        cCargoItemBadQty = 0
        cCargoItemLostQty = 0
        cCargoItemRefuseQty = 0
        ' 1900-01-01 is the "no date" value. It is saved and reloaded like any real date.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtLatestDate = CDate("1900-01-01")
        strLatestPersonNo = ""
        cCargoItemGetQty = 0
        lDangerousLevel = 0
        cPageNumber = 0
        strUnNo = ""
        lCargoItemType = 0
        strMaterialNumbers = ""
        lRailwayID = -1
        cCargoItemBadWT = 0
        cCargoItemBadVol = 0
        strItemShipperNo = ""
        strItemShipperPersonNo = ""
        strItemActShipperName = ""
        strItemShipperTel = ""
        strItemShipperFax = ""
        strItemLoadProvinceNo = ""
        strItemLoadCityNo = ""
        strItemLoadAreaNo = ""
        strItemShipper = ""
        strConsigneeNo = ""
        strConsigneePersonNo = ""
        strActConsignee = ""
        strConsigneeTel = ""
        strConsigneeFax = ""
        strDestProvinceNo = ""
        strDestCityNo = ""
        strDestAreaNo = ""
        strConsignee = ""
        cCargoItemSmallQty = 0
        cCargoItemSmallWT = 0
        cCargoItemSmallVol = 0
        lCargoItemWagonArriveType = 0
        lOutPreMainID = -1
        dCargoItemSignQty = 0
        dCargoItemSignWT = 0
        dCargoItemSignVol = 0
        dtCargoItemSignDate = CDate("1900-01-01")
        ' The error message is not reset. Text from a failed LoadFromDB survives the ClearData
        ' that the failure triggers.
        dtRailWayStationDate = CDate("1900-01-01")

    End Sub

    Private Sub SetDefaultNew()
        ' The constructor is the only caller. A new object is therefore identical to one that has
        ' just been through ClearData.
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Loaded moves to Changed. A New object stays New however many fields are edited, so
    ''' it is still inserted, not updated. A Changed object stays Changed. A Deleted object is not
    ''' changed here, so edits to it are never saved by SaveToDB.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '记录状态变化
        Select Case (lObjStatus)
            ' A New object has no row yet, so there is nothing to mark. Its next save inserts all
            ' of its fields.
            Case SysObjStatusConstants.SysObjStatusNew
            ' Further edits keep a Changed object Changed, and one SaveToDB writes them all in a
            ' single update.
            Case SysObjStatusConstants.SysObjStatusChanged
            Case SysObjStatusConstants.SysObjStatusLoaded
                ' Example: LoadFromDB(42) leaves the object Loaded. Setting CargoItemQty from 10
                ' to 12 reaches this case and makes it Changed. SaveToDB then updates row 42 and
                ' returns it to Loaded.
                lObjStatus = SysObjStatusConstants.SysObjStatusChanged
            Case SysObjStatusConstants.SysObjStatusDeleted
        End Select
    End Sub

End Class
