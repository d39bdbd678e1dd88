''' <summary>
''' Shared helpers for building DataTable columns, reversibly encrypting text to Base64 with DES,
''' joining strings as CSV, and substituting defaults for null or empty values. EncryptText and
''' DecryptText are the public pair, and both pass the same key to the private routines.
''' </summary>
Friend Module modWRDBProject

  Friend Const REGAPP As String = "WRDB"

  ''' <summary>
  ''' A Nothing default becomes DBNull. MaxLength is applied only to String columns and is ignored
  ''' for every other type.
  ''' </summary>
  Friend Function NewColumn(ColumnName As String, Caption As String, DataType As Type, Optional MaxLength As Integer = 0, Optional DefaultValue As Object = Nothing) As DataColumn
    Dim col As DataColumn = New DataColumn()
    With col
      .ColumnName = ColumnName
      .Caption = Caption
      .DataType = DataType
      If (DefaultValue Is Nothing) Then
        .DefaultValue = System.DBNull.Value
      Else
        .DefaultValue = DefaultValue
      End If
      If DataType Is GetType(String) Then .MaxLength = MaxLength
    End With
    Return col
  End Function

  Friend Function EncryptText(ByVal strText As String) As String
    Return Encrypt(strText, "KEY_PLACEHOLDER")
  End Function

  <System.Diagnostics.DebuggerStepThrough()> _
  Friend Function DecryptText(ByVal strText As String) As String
    Try
      ' Any failure, including the ApplicationException raised by Decrypt, is turned into an empty
      ' string.
      Return Decrypt(strText, "KEY_PLACEHOLDER")
    Catch ex As Exception
      Return ""
    End Try
  End Function

  Private Function Encrypt(ByVal strText As String, ByVal strEncrKey As String) As String
    Dim byKey() As Byte = New Byte() {}
    If strText = "" Then Return ""

    Dim IV() As Byte = New Byte() {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF} ' Define IV
    ' Only the first 8 characters of the key are used, encoded as UTF-8, because DES takes an
    ' 8-byte key.
    byKey = System.Text.Encoding.UTF8.GetBytes(Strings.Left(strEncrKey, 8))

    Dim des As New System.Security.Cryptography.DESCryptoServiceProvider()
    Dim inputByteArray() As Byte = System.Text.Encoding.UTF8.GetBytes(strText)
    Dim ms As New System.IO.MemoryStream()
    Dim cs As New System.Security.Cryptography.CryptoStream(ms, des.CreateEncryptor(byKey, IV), System.Security.Cryptography.CryptoStreamMode.Write)
    cs.Write(inputByteArray, 0, inputByteArray.Length)
    ' Pads and writes the final block into ms, which must happen before the bytes are read.
    cs.FlushFinalBlock()
    Return Convert.ToBase64String(ms.ToArray)
  End Function

  <System.Diagnostics.DebuggerStepThrough()>
  Private Function Decrypt(ByVal strText As String, ByVal sDecrKey As String) As String
    Dim byKey() As Byte = New Byte() {}
    If strText = "" Then Return ""

    Dim IV() As Byte = New Byte() {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF} ' Define IV
    Dim inputByteArray(strText.Length) As Byte
    Try
      byKey = System.Text.Encoding.UTF8.GetBytes(Strings.Left(sDecrKey, 8))
      Dim des As New System.Security.Cryptography.DESCryptoServiceProvider()
      inputByteArray = Convert.FromBase64String(strText)
      Dim ms As New System.IO.MemoryStream()
      Dim cs As New System.Security.Cryptography.CryptoStream(ms, des.CreateDecryptor(byKey, IV), System.Security.Cryptography.CryptoStreamMode.Write)
      cs.Write(inputByteArray, 0, inputByteArray.Length)
      cs.FlushFinalBlock()
      Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF8
      Return encoding.GetString(ms.ToArray)
    Catch ex As Exception
      ' Malformed Base64 or bad padding from the wrong key both end up here.
      Throw New ApplicationException("Unable to decrypt password; please respecify.")
    End Try
  End Function

  Friend Function ArrayToCSV(ByVal ar As String()) As String

    Dim strReturn As String = ""
    For Each itm As String In ar
      ' Items are trimmed and separated by commas. While the result is still empty, no comma is
      ' added, so {" ", "b "} gives "b".
      strReturn &= IIf(strReturn = "", "", ",") & itm.Trim
    Next
    Return strReturn

  End Function

  Friend Function TestNull(ByVal Value As Object, ByVal DefaultValue As Object) As Object
    ' A string of spaces is not empty, so it is returned unchanged.
    If IsDBNull(Value) OrElse IsNothing(Value) OrElse (TypeOf (Value) Is String AndAlso String.IsNullOrEmpty(CStr(Value))) Then
      Return DefaultValue
    Else
      Return Value
    End If
  End Function

  ''' <summary>
  ''' ByRef lets the replacement be written back to the caller's variable.
  ''' </summary>
  Friend Sub SetIfNull(ByRef Value As Object, ByVal DefaultValue As Object)
    If IsDBNull(Value) OrElse IsNothing(Value) OrElse (TypeOf (Value) Is String AndAlso Value = "") Then
      Value = DefaultValue
    End If
  End Sub

End Module
