'*************************************************************************************************
'*  Stand-ins for the maker's master classes (stores, departments, staff, payment kinds, company
'*  settings, customers, items), its date manager and its master search form. They read the
'*  replacement database; only the members that MT2802 calls.
'*************************************************************************************************

''' <summary>
''' One master table of code and name by company (TENPO, BUMON, TANTO, SNAME, KYAKU, SYOHN).
''' </summary>
Public Class ClsMaster
    Public mcnnMate As SqliteConnection
    Public mobjcommDB As ClsCommDB

    Private mstrTable As String

    Public Sub New(ByVal strTable As String)
        mstrTable = strTable
    End Sub

    ''' <summary>
    ''' The name of a code in the company's master, "" when the code isn't there.
    ''' </summary>
    Public Function fncName_Get(ByVal intKaisya As Integer, ByVal lngCd As Long) As String
        Dim objRow() As Object = ClsCommDB.fncRow_Get(mcnnMate, "SELECT NM FROM " & mstrTable & " WHERE KAISYA = @p0 AND CD = @p1", intKaisya, lngCd)

        If objRow Is Nothing Then
            Return ""
        End If

        Return CStr(objRow(0))
    End Function

    ''' <summary>
    ''' Every code and name of the company's master, in code order.
    ''' </summary>
    Public Function fncList_Get(ByVal intKaisya As Integer) As DataTable
        Return ClsCommDB.fncTable_Get(mcnnMate, "SELECT CD, NM FROM " & mstrTable & " WHERE KAISYA = @p0 ORDER BY CD", intKaisya)
    End Function
End Class

''' <summary>
''' Company settings (SYSTM).
''' </summary>
Public Class ClsSystm
    Inherits ClsMaster

    Public Structure UdtSYSTM
        Public mintKAISYA As Integer
        Public mintHAJIME As Integer
        Public mintSIME As Integer
        Public mstrNM As String
        Public mstrADDR1 As String
        Public mstrADDR2 As String
        Public mstrTEL As String
    End Structure

    Public mudtSYSTM(0) As UdtSYSTM

    Public Sub New()
        MyBase.New("SYSTM")
    End Sub

    Public Sub subシステム_Clear_All()
        ReDim mudtSYSTM(0)
        With mudtSYSTM(0)
            .mstrNM = ""
            .mstrADDR1 = ""
            .mstrADDR2 = ""
            .mstrTEL = ""
        End With
    End Sub

    Public Function fncシステム_get() As Boolean
        Dim objRow() As Object = ClsCommDB.fncRow_Get(mcnnMate, "SELECT HAJIME, SIME, NM, ADDR1, ADDR2, TEL FROM SYSTM WHERE KAISYA = @p0", mudtSYSTM(0).mintKAISYA)

        If objRow Is Nothing Then
            Return False
        End If

        With mudtSYSTM(0)
            .mintHAJIME = CInt(objRow(0))
            .mintSIME = CInt(objRow(1))
            .mstrNM = CStr(objRow(2))
            .mstrADDR1 = CStr(objRow(3))
            .mstrADDR2 = CStr(objRow(4))
            .mstrTEL = CStr(objRow(5))
        End With
        Return True
    End Function
End Class

''' <summary>
''' Customers (KYAKU).
''' </summary>
Public Class ClsKyaku
    Inherits ClsMaster

    Public Structure UdtKMF
        Public mintKAISYA As Integer
        Public mlngCD As Long
        Public mstrNM As String
        Public mintSKUBN1 As Integer
        Public mintSKUBN2 As Integer
        Public mintSKUBN3 As Integer
    End Structure

    Public mudtKMF(0) As UdtKMF

    Public Sub New()
        MyBase.New("KYAKU")
    End Sub

    Public Function fnc顧客_get() As Boolean
        Dim objRow() As Object = ClsCommDB.fncRow_Get(mcnnMate, "SELECT NM, SKUBN1, SKUBN2, SKUBN3 FROM KYAKU WHERE KAISYA = @p0 AND CD = @p1", mudtKMF(0).mintKAISYA, mudtKMF(0).mlngCD)

        If objRow Is Nothing Then
            Return False
        End If

        With mudtKMF(0)
            .mstrNM = CStr(objRow(0))
            .mintSKUBN1 = CInt(objRow(1))
            .mintSKUBN2 = CInt(objRow(2))
            .mintSKUBN3 = CInt(objRow(3))
        End With
        Return True
    End Function
End Class

''' <summary>
''' Items (SYOHN), by company and JAN code.
''' </summary>
Public Class ClsSyohn
    Inherits ClsMaster

    Public mintKaisya As Integer
    Public mintTenpo As Integer
    Public mlngCd As Long
    Public mstrSyohn_Name As String

    Public Sub New()
        MyBase.New("SYOHN")
    End Sub

    Public Function fncSyohn_Check() As Boolean
        mstrSyohn_Name = fncName_Get(mintKaisya, mlngCd)
        Return mstrSyohn_Name <> ""
    End Function
End Class

''' <summary>
''' Date manager: the week start, the first month of the business year and the closing day.
''' </summary>
Public Class Cls日付管理
    Public mint週開始 As Integer
    Public mint期首 As Integer
    Public mint締日 As Integer
End Class

''' <summary>
''' Master search form; MT2802 only hands it the connection.
''' </summary>
Public Class FrmMs_Get
    Inherits Form

    Public mcnnMate As SqliteConnection
End Class
