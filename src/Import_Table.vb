' Maps each row of the Import table to an XPO object, so imported point records can be loaded and
' saved through a DevExpress session. Each record holds the source file name, the user and import
' date, a point label with X, Y and Z coordinates and a description, sixty generic text columns,
' and reference, geographic, station, project and scan-date values. The class has no logic of its
' own. Reading and writing go through the Session passed to the constructor.
Imports DevExpress.Xpo

''' <summary>
''' The persistent name binds the class to the table Import rather than to a table named after the
''' class. XPLiteObject keeps the mapping to plain columns, without the deferred-deletion and
''' optimistic-locking columns that XPObject adds.
''' </summary>
<PersistentAttribute("Import")>
Public Class Import_Table
    Inherits XPLiteObject
    ''' <summary>
    ''' The key is declared without automatic generation, so each new record needs a unique IMPORTID
    ''' assigned before it is saved.
    ''' </summary>
    <Key, DisplayName("IMPORTID")> Public IMPORTID As Integer
    <DisplayName("FILENAME")> Public FILENAME As String
    <DisplayName("USER")> Public [USER] As String
    <DisplayName("Imported_Date")> Public Imported_Date As Date
    <DisplayName("PT")> Public PT As String
    ''' <summary>
    ''' Integer and Double fields cannot be Nothing, so a numeric value that is never assigned holds
    ''' zero. An unassigned string stays Nothing.
    ''' </summary>
    <DisplayName("X")> Public X As Double
    <DisplayName("Y")> Public Y As Double
    <DisplayName("Z")> Public Z As Double
    <DisplayName("Desc")> Public Desc As String
    ''' <summary>
    ''' FIELD1 to FIELD60 are untyped text slots, and nothing in this class fixes what each one
    ''' holds. Their meaning comes from the code that fills and reads them.
    ''' </summary>
    <DisplayName("FIELD1")> Public FIELD1 As String
    <DisplayName("FIELD2")> Public FIELD2 As String
    <DisplayName("FIELD3")> Public FIELD3 As String
    <DisplayName("FIELD4")> Public FIELD4 As String
    <DisplayName("FIELD5")> Public FIELD5 As String
    <DisplayName("FIELD6")> Public FIELD6 As String
    <DisplayName("FIELD7")> Public FIELD7 As String
    <DisplayName("FIELD8")> Public FIELD8 As String
    <DisplayName("FIELD9")> Public FIELD9 As String
    <DisplayName("FIELD10")> Public FIELD10 As String
    <DisplayName("FIELD11")> Public FIELD11 As String
    <DisplayName("FIELD12")> Public FIELD12 As String
    <DisplayName("FIELD13")> Public FIELD13 As String
    <DisplayName("FIELD14")> Public FIELD14 As String
    <DisplayName("FIELD15")> Public FIELD15 As String
    <DisplayName("FIELD16")> Public FIELD16 As String
    <DisplayName("FIELD17")> Public FIELD17 As String
    <DisplayName("FIELD18")> Public FIELD18 As String
    <DisplayName("FIELD19")> Public FIELD19 As String
    <DisplayName("FIELD20")> Public FIELD20 As String
    <DisplayName("FIELD21")> Public FIELD21 As String
    <DisplayName("FIELD22")> Public FIELD22 As String
    <DisplayName("FIELD23")> Public FIELD23 As String
    <DisplayName("FIELD24")> Public FIELD24 As String
    <DisplayName("FIELD25")> Public FIELD25 As String
    <DisplayName("FIELD26")> Public FIELD26 As String
    <DisplayName("FIELD27")> Public FIELD27 As String
    <DisplayName("FIELD28")> Public FIELD28 As String
    <DisplayName("FIELD29")> Public FIELD29 As String
    <DisplayName("FIELD30")> Public FIELD30 As String
    <DisplayName("FIELD31")> Public FIELD31 As String
    <DisplayName("FIELD32")> Public FIELD32 As String
    <DisplayName("FIELD33")> Public FIELD33 As String
    <DisplayName("FIELD34")> Public FIELD34 As String
    <DisplayName("FIELD35")> Public FIELD35 As String
    <DisplayName("FIELD36")> Public FIELD36 As String
    <DisplayName("FIELD37")> Public FIELD37 As String
    <DisplayName("FIELD38")> Public FIELD38 As String
    <DisplayName("FIELD39")> Public FIELD39 As String
    <DisplayName("FIELD40")> Public FIELD40 As String
    <DisplayName("FIELD41")> Public FIELD41 As String
    <DisplayName("FIELD42")> Public FIELD42 As String
    <DisplayName("FIELD43")> Public FIELD43 As String
    <DisplayName("FIELD44")> Public FIELD44 As String
    <DisplayName("FIELD45")> Public FIELD45 As String
    <DisplayName("FIELD46")> Public FIELD46 As String
    <DisplayName("FIELD47")> Public FIELD47 As String
    <DisplayName("FIELD48")> Public FIELD48 As String
    <DisplayName("FIELD49")> Public FIELD49 As String
    <DisplayName("FIELD50")> Public FIELD50 As String
    <DisplayName("FIELD51")> Public FIELD51 As String
    <DisplayName("FIELD52")> Public FIELD52 As String
    <DisplayName("FIELD53")> Public FIELD53 As String
    <DisplayName("FIELD54")> Public FIELD54 As String
    <DisplayName("FIELD55")> Public FIELD55 As String
    <DisplayName("FIELD56")> Public FIELD56 As String
    <DisplayName("FIELD57")> Public FIELD57 As String
    <DisplayName("FIELD58")> Public FIELD58 As String
    <DisplayName("FIELD59")> Public FIELD59 As String
    <DisplayName("FIELD60")> Public FIELD60 As String
    <DisplayName("REFTABLE")> Public REFTABLE As String
    <DisplayName("Lat")> Public Lat As Double
    <DisplayName("Lng")> Public Lng As Double
    <DisplayName("BSta")> Public BSta As Double
    <DisplayName("ESta")> Public ESta As Double
    <DisplayName("REFID")> Public REFID As Integer
    <DisplayName("CLDEF")> Public CLDEF As Integer
    <DisplayName("LastScanDate")> Public LastScanDate As DateTime
    <DisplayName("ProjId")> Public ProjId As Integer

    ''' <summary>
    ''' XPO creates and loads objects through this constructor. Passing the session ties the object
    ''' to it, so the object is saved through that session.
    ''' </summary>
    Public Sub New(ByVal session As Session)
        MyBase.New(session)
    End Sub
End Class
