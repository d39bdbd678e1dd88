' Declares entry points of the native heclib50.dll so managed code can open a DSS file, catalog
' it, look up a record's type, read and write regular time series and paired data, set options and
' close the file. Each text argument is followed by an integer that must carry that text's length.
' The table variable filled by ZOPEN goes to ZDTYPE, ZCAT and the read and write routines, and
' last to ZCLOSE.
Imports System.IO
Imports System.Runtime.InteropServices
Imports atcData

Module modDSS

    ' *********************************************************
    ' *** DSSTS Utility Declarations For Access to HEC5Q Code
    ' ***
    ' *** *Open the File 
    ' *** *Get all CATLOG Information
    ' *** *Close the File 
    ' *********************************************************
    Declare Sub ZCAT Lib "heclib50.dll" Alias "ZCAT_" (ByRef lngIFLTAB As Integer, ByRef lngICUNIT As Integer, ByRef lngICDUNT As Integer, ByRef lngINUNIT As Integer, ByVal strCINSTR As String, ByVal lngL_CINSTR As Integer, ByRef lngLABREV As Integer, ByRef lngLDOSRT As Integer, ByRef lngLCDCAT As Integer, ByRef lngNORECS As Integer)
    ''' <summary>
    ''' Closes the file held by the table that ZOPEN filled, so it comes last in the sequence for
    ''' that file.
    ''' </summary>
    Declare Sub ZCLOSE Lib "heclib50.dll" Alias "ZCLOSE_" (ByRef IFLTAB As Integer)
    ''' <summary>
    ''' Looks up one pathname and returns its size, whether it exists, and its data type both as
    ''' text and as a number; lngL_DType is the length of the type text.
    ''' </summary>
    Declare Sub ZDTYPE Lib "heclib50.dll" Alias "ZDTYPE_" (ByRef lngIFLTAB As Integer, ByVal strPath As String, ByVal lngL_Path As Integer, ByRef lngNSize As Integer, ByRef lngLExist As Integer, ByVal strDType As String, ByVal lngL_DType As Integer, ByRef lngDType As Integer)
    ''' <summary>
    ''' ISTAT carries the open status back, so check it before passing IFLTAB to any other routine.
    ''' </summary>
    Declare Sub ZOPEN Lib "heclib50.dll" Alias "ZOPEN_" (ByRef IFLTAB As Integer, ByVal CName As String, ByVal Len_CName As Integer, ByRef ISTAT As Integer)
    ''' <summary>
    ''' Opens the catalog files for the named DSS file and returns their unit numbers, flags and a
    ''' record count; the unit numbers are what ZCAT expects in lngICUNIT and lngICDUNT.
    ''' </summary>
    Declare Sub ZOPNCA Lib "heclib50.dll" Alias "ZOPNCA_" (ByVal strCDSSFI As String, ByVal lngL_CDSSFI As Integer, ByRef lngICUNIT As Integer, ByRef lngLGENCA As Integer, ByRef lngLOPNCA As Integer, ByRef lngLCATLG As Integer, ByRef lngICDUNT As Integer, ByRef lngLGENCD As Integer, ByRef lngLOPNCD As Integer, ByRef lngLCATCD As Integer, ByRef lngNRECS As Integer)
    ''' <summary>
    ''' Reads a paired-data record for a path, returning ordinate and curve counts, units and types
    ''' for both axes, values into sngValues, labels, a user header and a status in lngSTAT.
    ''' </summary>
    Declare Sub ZRPD Lib "heclib50.dll" Alias "ZRPD_" (ByRef lngIFLTAB As Integer, ByVal strPath As String, ByVal lngL_Path As Integer, ByRef lngNORD As Integer, ByRef lngNCURVE As Integer, ByRef lngHoriz As Integer, ByVal str1Unit As String, ByVal lngL_1Unit As Integer, ByVal str1Type As String, ByVal lngL_1Type As Integer, ByVal str2Unit As String, ByVal lngL_2Unit As Integer, ByVal str2Type As String, ByVal lngL_2Type As Integer, ByRef sngValues As Single, ByRef lngKVals As Integer, ByRef lngNVals As Integer, ByVal strLabel As String, ByVal lngL_Label As Integer, ByRef lngKLabel As Integer, ByRef lngLabel As Integer, ByRef lngHEADU As Integer, ByRef lngHKeadU As Integer, ByRef lngNHEADU As Integer, ByRef lngSTAT As Integer)
    ''' <summary>
    ''' Reads a regular-interval series for the path from CDate and CTime; sngValues is passed by
    ''' reference, so the caller passes the first element of its value array, and units, type,
    ''' offset and status come back through the last arguments.
    ''' </summary>
    Declare Sub ZRRTS Lib "heclib50.dll" Alias "ZRRTS_" (ByRef lngIFLTAB As Integer, ByVal strCPATH As String, ByVal lngL_CPath As Integer, ByVal strCDate As String, ByVal lngL_CDate As Integer, ByVal strCTime As String, ByVal lngL_CTime As Integer, ByRef lngNVals As Integer, ByRef sngValues As Single, ByVal strCUnits As String, ByVal lngL_CUnits As Integer, ByVal strCType As String, ByVal lngL_CType As Integer, ByRef lngIOFSET As Integer, ByRef lngISTAT As Integer)
    ''' <summary>
    ''' Sets a library option named by strSet, with its value given as text in strVal or as a number
    ''' in lngVal.
    ''' </summary>
    Declare Sub ZSET Lib "heclib50.dll" Alias "ZSET_" (ByVal strSet As String, ByVal lngL_Set As Integer, ByVal strVal As String, ByVal lngL_Val As Integer, ByRef lngVal As Integer)
    ''' <summary>
    ''' Writes a paired-data record; its arguments mirror ZRPD without the K-prefixed ones and with
    ''' lngPlan added.
    ''' </summary>
    Declare Sub ZSPD Lib "heclib50.dll" Alias "ZSPD_" (ByRef lngIFLTAB As Integer, ByVal strPath As String, ByVal lngL_Path As Integer, ByRef lngNORD As Integer, ByRef lngNCURVE As Integer, ByRef lngHoriz As Integer, ByVal str1Unit As String, ByVal lngL_1Unit As Integer, ByVal str1Type As String, ByVal lngL_1Type As Integer, ByVal str2Unit As String, ByVal lngL_2Unit As Integer, ByVal str2Type As String, ByVal lngL_2Type As Integer, ByRef sngValues As Single, ByVal strLabel As String, ByVal lngL_Label As Integer, ByRef lngLabel As Integer, ByRef lngHEADU As Integer, ByRef lngNHEADU As Integer, ByRef lngPlan As Integer, ByRef lngSTAT As Integer)
    ''' <summary>
    ''' Writes a regular series from CDate and CTime; it mirrors ZRRTS except that lngIPLAN takes
    ''' the place of the offset.
    ''' </summary>
    Declare Sub ZSRTS Lib "heclib50.dll" Alias "ZSRTS_" (ByRef lngIFLTAB As Integer, ByVal strCPATH As String, ByVal lngL_CPath As Integer, ByVal strCDate As String, ByVal lngL_CDate As Integer, ByVal strCTime As String, ByVal lngL_CTime As Integer, ByRef lngNVals As Integer, ByRef sngValues As Single, ByVal strCUnits As String, ByVal lngL_CUnits As Integer, ByVal strCType As String, ByVal lngL_CType As Integer, ByRef lngIPLAN As Integer, ByRef lngISTAT As Integer)

    '**************************************************************
    ' UI/z-graphics *dt: format of the date/time string (WGRUTL.for)
    ' ***
    ' *** Given Julian date and second into the day:
    ' *** *Create the Long Date and Short Date
    ' *** *Create the Long Time and Short Time
    ' ***
    ' *** Given Date String:
    ' *** *Create Julian Date
    ' *** *Create the Long Date and Short Date
    '**************************************************************
    Declare Sub DETTAXIS Lib "heclib50.dll" Alias "DETTAXIS" (ByRef JULS As Integer, ByRef ISTIME As Integer, ByRef JULE As Integer, ByRef IETIME As Integer, ByRef JMinTic As Integer, ByRef ITMinTic As Integer, ByRef NMinTic As Integer, ByRef JMAJTIC As Integer, ByRef ITMAJTIC As Integer, ByRef NMAJTIC As Integer, ByRef J2AXIS As Integer, ByRef IT2AXIS As Integer, ByRef NC2AXISL As Integer, ByVal CoLMAJTIC As String, ByVal L_CoLMAJTIC As Integer, ByVal C2oAXISL As String, ByVal L_C2oAXISL As Integer, ByRef ISTAT As Integer)

    ''' <summary>
    ''' Opens a file on the native side and returns its unit in IUNIT; the name is marshaled as a
    ''' by-reference VB string, and the unit is what FORTRANCLOSEFILE later takes.
    ''' </summary>
    Public Declare Function FORTRANOPENFILE Lib "heclib50.dll" Alias "FORTRANOPEN_" (<MarshalAs(UnmanagedType.VBByRefStr)> ByRef CName As String, ByVal L_CName As Integer, ByRef IUNIT As Integer) As Integer
    ''' <summary>
    ''' Closes the unit that FORTRANOPENFILE returned.
    ''' </summary>
    Public Declare Function FORTRANCLOSEFILE Lib "heclib50.dll" Alias "FORTRANCLOSE_" (ByRef lngUnit As Integer) As Integer

End Module
