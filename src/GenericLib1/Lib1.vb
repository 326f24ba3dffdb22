' Parses two kinds of plain-text configuration files into in-memory values. The keyword readers
' scan a 'Name=value' file line by line, skipping blank lines and ';' or '//' comment lines, and
' check every other line against a regular expression. They collect the values of lines whose name
' starts with the requested keyword, and numbers written in decimal or 0x hex are normalized
' through UInt32. The object-file readers turn 'index,subindex=data' lines (and, in the test
' variant, 'index,subindex?wait?data' lines) into ObjectType or ObjectDrive_ObjectTestType
' entries, using ConvertStr_Uint32 for each numeric field and taking the entry size from the
' number of hex digits. Every public reader follows the same error protocol: it returns at once if
' the ByRef Err flag is already set, and when it sets Err itself it puts a message in ErrStr.
Imports System.IO
Imports System.Convert
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices


Public Class Lib1

#Region " Class Data type "

  ''' <summary>
  ''' Size tags attached to parsed objects; the readers in this class assign only Unsigned8,
  ''' Unsigned16 and Unsigned32, chosen from the number of hex digits in the data field.
  ''' </summary>
  Public Enum DataTypes As Integer
    Integer8 = 2
    Integer16 = 3
    Integer32 = 4
    Unsigned8 = &H5
    Unsigned16 = &H6
    Unsigned32 = &H7
    VisibleString = &H9
    OctetString = &HA
  End Enum

  ''' <summary>
  ''' Container filled by ReadDriveObjectFileBis1 and ReadDriveObjectFileBis2. The list is created
  ''' here so the readers can clear it and append to it directly, and each read replaces its
  ''' contents with the file's entries in file order.
  ''' </summary>
  Public Class ObjectFile
    Public ListObject As List(Of ObjectType)
    Public Sub New()
      ListObject = New List(Of ObjectType)
    End Sub
  End Class
  ''' <summary>
  ''' Container filled by ReadDriveObject_TestObjectFileBis2, holding plain set entries and test
  ''' entries mixed in file order.
  ''' </summary>
  Public Class TestObjectFile
    Public ListObject As List(Of ObjectDrive_ObjectTestType)
    Public Sub New()
      ListObject = New List(Of ObjectDrive_ObjectTestType)
    End Sub
  End Class
  ''' <summary>
  ''' The class keeps no instance state, so one instance can serve many reads; each method works
  ''' only on its arguments.
  ''' </summary>
  Public Sub New()
  End Sub
  ''' <summary>
  ''' One parsed 'index,subindex=data' line. Data holds the value and Size records its width as it
  ''' was written in hex, so '0x0012' gives Unsigned16 even though the value fits in a byte.
  ''' </summary>
  Public Class ObjectType
    Public Index As UInt16
    Public SubInd As Byte
    Public Data As UInt32
    Public Size As DataTypes
  End Class

  ''' <summary>
  ''' One parsed line of a test object file. WaitTime_ms is filled only when IsTestObject is True
  ''' (an 'index,subindex?wait?data' line) and otherwise stays 0.
  ''' </summary>
  Public Class ObjectDrive_ObjectTestType
    Public Index As UInt16
    Public SubInd As Byte
    Public Data As UInt32
    Public Size As DataTypes
    Public WaitTime_ms As UInt32
    Public IsTestObject As Boolean
  End Class

#End Region


  ''' <summary>
  ''' Parses a decimal string or a '0x' hex string into a UInt32, ignoring surrounding spaces and
  ''' the case of the prefix. Zero is also a valid result, so callers must check Err rather than the
  ''' return value to detect a failure.
  ''' </summary>
  Public Function ConvertStr_Uint32(ByVal InStr As String, ByRef Err As Boolean, Optional ByVal DoNotWarn As Boolean = False) As UInt32
    '-------------------------------------------------------------
    ' Input DEC or 0xhexa
    ' return UINT32 , 0 if error
    '-------------------------------------------------------------
    Dim RetValU64 As UInt64
    Dim RetVal As UInt32
    ' Err is shared across a chain of calls: once an earlier conversion has failed, later ones
    ' return 0 without parsing, so only the first failure is reported.
    If Err Then Return (0)
    InStr = InStr.Trim
    ' Upper-casing lets one StartsWith test accept both '0x' and '0X'; the digits are unaffected
    ' because Convert accepts hex letters in either case.
    InStr = InStr.ToUpper
    Try
      If (InStr.StartsWith("0X")) Then
        InStr = InStr.Remove(0, 2)
        ' Hex path: more than 8 hex digits or a non-hex character makes Convert throw, and the
        ' Catch turns that into Err.
        RetVal = Convert.ToUInt32(InStr, 16)
      Else
        ' Decimal path: parsing as UInt64 first lets values just above the UInt32 range be
        ' rejected explicitly, e.g. '4294967296' parses as UInt64 and then fails the check below.
        ' Text that does not fit UInt64, or a negative value such as '-1', throws and is caught.
        RetValU64 = Convert.ToUInt64(InStr)
        If (RetValU64 > 4294967295) Then
          Err = True
          Return (0)
        End If
        RetVal = Convert.ToUInt32(InStr)
      End If
    Catch ex As Exception
      Err = True
      Return (0)
    End Try
    Return (RetVal)
  End Function
  ''' <summary>
  ''' Collects, in file order and as strings, every value of the lines whose name begins with
  ''' InKeyWord. Quoted values come back without their quotes, and numeric values are parsed and
  ''' stored in decimal form, so 'Gain=0x10' adds "16". The match is a prefix test, so the keyword
  ''' 'Gain' also picks up 'GainMax=...'. Returns True only when at least one value was added; False
  ''' with Err still unset means the keyword was absent.
  ''' </summary>
  Public Function ReadTXTkeyword_retStrings(ByVal InKeyWord As String, ByRef lstString As List(Of String), ByVal path As String, ByRef Err As Boolean, ByRef ErrStr As String, Optional ByVal bClearLstBefore As Boolean = False) As Boolean
    '-------------------------------------------------------------
    ' Read in blocks of keywords.
    ' if lstString containts 2 items, then in the file, we are going to find 2 same keywords
    ' input : a list of string to find (without '=' on right side)
    ' uousut : set of string value in the same order that Input keywords
    ' ErrStr : error description
    '-------------------------------------------------------------
    Dim KeyWordValue As String
    ' bClear makes the first matching line empty the list, so earlier contents are replaced rather
    ' than appended to. A file without the keyword leaves the list untouched unless
    ' bClearLstBefore was set.
    Dim bClear As Boolean = True
    Dim retb As Boolean = False

    If Err Then Return (False)
    Try
      ' EX : "TextA=0x1234"
      ' Index_Max = 254 or 0xfe
      Dim RegExpAlone As New Regex("^([0-9a-zA-Z_]{1,255})=([0-9]{1,255}|[0]{1}[x]{1}[0-9a-fA-F]{1,255})$")
      ' Every non-comment line must match one of two shapes. RegExpAlone takes a name made of
      ' letters, digits and '_' followed by a decimal number or a lowercase '0x' hex number.
      ' RegExpParen takes a name followed by double-quoted text from the listed character set,
      ' which contains neither '=' nor the quote itself, so the Split on '=' below always yields
      ' the name and the whole value.
      Dim RegExpParen As New Regex("^([0-9a-zA-Z_]{1,255})=""([0-9a-zA-Z:/\\\\._,;éèàê°'()\-ëîïô!?%*€ ]{1,255})""$")

      Dim line As String
      Dim Paren As Boolean
      Dim Splitstring() As String
      ' Clearing here empties the list even when the file turns out not to contain the keyword.
      If bClearLstBefore Then lstString.Clear()
      ' Read the file and display it line by line.
      Using objReader As New System.IO.StreamReader(path, System.Text.Encoding.Default)
        Do
          line = objReader.ReadLine()
          If IsNothing(line) Then Exit Do
          line = line.Trim
          If String.IsNullOrEmpty(line) Then Continue Do
          ' Lines starting with ';' or '//' are comments. Checking Length before reading line(1)
          ' keeps a lone '/' from indexing past the end; such a line then fails the pattern check.
          If (line(0) = ";") OrElse ((line(0) = "/") AndAlso (line.Length > 1) AndAlso (line(1) = "/")) Then
            Continue Do
          End If

          ' text without parenthesis?
          If RegExpAlone.IsMatch(line) Then
            Paren = False  ' non
          ElseIf RegExpParen.IsMatch(line) Then
            Paren = True
          Else
            ' Any other line stops the whole read: values already added for this keyword stay in
            ' the list, and the caller sees Err set with the offending line in ErrStr.
            ErrStr = "Incorrect file" & path & " , line : '" & line & "'"
            Err = True
            Return (False)
          End If
          ' if in the line we have a keyword....
          If line.StartsWith(InKeyWord) Then
            ' if bClear true => clear table only once !
            If bClear Then
              lstString.Clear()
              bClear = False
            End If
            Splitstring = line.Split("=")
            If Paren Then
              ' text inside between parens (double quote)
              KeyWordValue = Splitstring(1).Remove(0, 1)
              KeyWordValue = KeyWordValue.Remove(KeyWordValue.Length - 1, 1)
              lstString.Add(KeyWordValue)
              retb = True
            Else
              ' value
              KeyWordValue = Splitstring(1)
              If KeyWordValue.StartsWith("0x") Or KeyWordValue.StartsWith("0X") Then
                KeyWordValue = KeyWordValue.Remove(0, 2)
                ' The parsed UInt32 is assigned back to a String variable, so the list receives
                ' decimal text. A hex number wider than 8 digits, which the pattern allows,
                ' overflows and lands in the Catch.
                KeyWordValue = Convert.ToUInt32(KeyWordValue, 16)
                lstString.Add(KeyWordValue)
                retb = True
              Else
                ' Decimal text also goes through UInt32, so '007' is stored as '7' and anything
                ' above 4294967295 throws into the Catch.
                KeyWordValue = Convert.ToUInt32(KeyWordValue, 10)
                lstString.Add(KeyWordValue)
                retb = True
              End If
            End If
          End If
        Loop
      End Using
    Catch ex As Exception
      ' A missing or unreadable file and a numeric overflow all end here with the same message.
      ' The list is emptied, so the caller gets no partial data from this path.
      ErrStr = "Can not read TXT file '" & path & "'"
      Err = True
      lstString.Clear()
      Return (False)
    End Try
    Return (retb)
  End Function
  ''' <summary>
  ''' Same scan, comment handling and prefix matching as ReadTXTkeyword_retStrings, but for numbers
  ''' only. A quoted value line fails the single pattern and is reported as an incorrect file, and
  ''' each value is stored as a UInt32, so 'Gain=0x10' adds 16.
  ''' </summary>
  Public Function ReadTXTkeyword_retValues(ByVal InKeyWord As String, ByRef lstString As List(Of UInt32), ByVal path As String, ByRef Err As Boolean, ByRef ErrStr As String, Optional ByVal bClearLstBefore As Boolean = False) As Boolean
    '-------------------------------------------------------------
    ' Read in blocks of keywords.
    ' if lstString containts 2 items, then in the file, we are going to find 2 same keywords
    ' input : a list of string to find (without '=' on right side)
    ' uousut : set of value (32bit) in the same order that Input keywords
    ' ErrStr : error description
    '-------------------------------------------------------------
    Dim KeyWordValue As String
    ' The list is cleared only at the first match, so repeated keyword lines within one call
    ' accumulate in file order.
    Dim bClear As Boolean = True
    Dim retb As Boolean = False

    If Err Then Return (False)
    Try
      ' EX : "TextA=0x1234"
      ' Index_Max = 254 or 0xfe
      Dim RegExpAlone As New Regex("^([0-9a-zA-Z_]{1,255})=([0-9]{1,255}|[0]{1}[x]{1}[0-9a-fA-F]{1,255})$")

      Dim line As String
      Dim Splitstring() As String
      If bClearLstBefore Then lstString.Clear()
      ' Read the file and display it line by line.
      Using objReader As New System.IO.StreamReader(path, System.Text.Encoding.Default)
        Do
          line = objReader.ReadLine()
          If IsNothing(line) Then Exit Do
          line = line.Trim
          If String.IsNullOrEmpty(line) Then Continue Do
          If (line(0) = ";") OrElse ((line(0) = "/") AndAlso (line.Length > 1) AndAlso (line(1) = "/")) Then
            Continue Do
          End If

          ' text without parenthesis?
          If RegExpAlone.IsMatch(line) Then
          Else
            ErrStr = "Incorrect file" & path & " , line : '" & line & "'"
            Err = True
            Return (False)
          End If
          ' if in the line we have a keyword....
          If line.StartsWith(InKeyWord) Then
            ' if bClear true => clear table only once !
            If bClear Then
              lstString.Clear()
              bClear = False
            End If
            Splitstring = line.Split("=")
            ' value
            KeyWordValue = Splitstring(1)
            If KeyWordValue.StartsWith("0x") Or KeyWordValue.StartsWith("0X") Then
              KeyWordValue = KeyWordValue.Remove(0, 2)
              ' KeyWordValue is a String, so the number makes a round trip: it is parsed to
              ' UInt32, held as decimal text, then converted back to UInt32 by Add.
              KeyWordValue = Convert.ToUInt32(KeyWordValue, 16)
              lstString.Add(KeyWordValue)
              retb = True
            Else
              KeyWordValue = Convert.ToUInt32(KeyWordValue, 10)
              lstString.Add(KeyWordValue)
              retb = True
            End If
          End If
        Loop
      End Using
    Catch ex As Exception
      ErrStr = "Can not read TXT file '" & path & "'"
      Err = True
      lstString.Clear()
      Return (False)
    End Try
    Return (retb)
  End Function
  ''' <summary>
  ''' Reads several keywords in one pass; each keyword's values go to the list at the same position
  ''' in arr_lstString, in file order. Example with keywords {"A","B"} and lines 'A=1', 'B=0x10',
  ''' 'A=2': list 0 holds 1 and 2, list 1 holds 16. A keyword that never appears leaves its list
  ''' empty. Returns True when any value was stored.
  ''' </summary>
  Public Function ReadBlockTXTkeywords_retValues(ByVal lstInKeyWord As List(Of String), ByRef arr_lstString() As List(Of UInt32), ByVal path As String, ByRef Err As Boolean, ByRef ErrStr As String, Optional ByVal bClearLstBefore As Boolean = False) As Boolean
    '-------------------------------------------------------------
    ' Read and store in order of InKeyWord in a list<String> array
    ' ATTENTION :IF A VALUE IS MISSING 0 IS RETURNED !!!
    '-------------------------------------------------------------
    Dim KeyWordValue As String
    Dim retb As Boolean = False
    Dim IndexInList As UInt32
    Dim Index As Integer
    If Err Then Return (False)

    ' The array must already exist, because its Length is read before the Try. If its size differs
    ' from the keyword count, it is replaced by a new array of fresh lists, which the caller
    ' receives through ByRef. If the sizes match, the existing lists are reused: they are emptied
    ' only when bClearLstBefore is set, and otherwise new values are appended.
    If arr_lstString.Length <> lstInKeyWord.Count Then
      ReDim arr_lstString(lstInKeyWord.Count - 1)
      For Index = 0 To arr_lstString.Length - 1
        arr_lstString(Index) = New List(Of UInt32)
      Next
    Else
      If bClearLstBefore Then
        For Each lst As List(Of UInt32) In arr_lstString
          lst.Clear()
        Next
      End If
    End If
    Try
      ' EX : "TextA=0x1234"
      ' Index_Max = 254 or 0xfe
      Dim RegExpAlone As New Regex("^([0-9a-zA-Z_]{1,255})=([0-9]{1,255}|[0]{1}[x]{1}[0-9a-fA-F]{1,255})$")
      Dim line As String
      Dim Splitstring() As String
      ' Read the file and display it line by line.
      Using objReader As New System.IO.StreamReader(path, System.Text.Encoding.Default)
        Do
          line = objReader.ReadLine()
          If IsNothing(line) Then Exit Do
          line = line.Trim
          If String.IsNullOrEmpty(line) Then Continue Do
          If (line(0) = ";") OrElse ((line(0) = "/") AndAlso (line.Length > 1) AndAlso (line(1) = "/")) Then
            Continue Do
          End If

          ' text without parenthesis
          If RegExpAlone.IsMatch(line) Then
            ' ok
          Else
            ErrStr = "Incorrect file" & path & " , line : '" & line & "'"
            Err = True
            Return (False)
          End If
          ' if in the line we have a keyword....

          IndexInList = 0
          ' Each line is tested against every keyword, so with overlapping prefixes such as 'Gain'
          ' and 'GainMax', a 'GainMax=5' line is added to both lists.
          For Each KeyWord As String In lstInKeyWord
            If line.StartsWith(KeyWord) Then
              Splitstring = line.Split("=")
              ' value
              KeyWordValue = Splitstring(1)
              If KeyWordValue.StartsWith("0x") Or KeyWordValue.StartsWith("0X") Then
                KeyWordValue = KeyWordValue.Remove(0, 2)
                KeyWordValue = Convert.ToUInt32(KeyWordValue, 16)
                arr_lstString(IndexInList).Add(KeyWordValue)
                retb = True
              Else
                KeyWordValue = Convert.ToUInt32(KeyWordValue, 10)
                arr_lstString(IndexInList).Add(KeyWordValue)
                retb = True
              End If
            End If
            ' IndexInList advances for every keyword, matched or not, so it stays equal to the
            ' keyword's position in lstInKeyWord.
            IndexInList += 1
          Next

        Loop
      End Using
    Catch ex As Exception
      ErrStr = "Can not read TXT file '" & path & "'"
      Err = True
      ' An exception empties every list. An invalid line returns earlier without clearing, so the
      ' values read up to that line are kept.
      For Each lst As List(Of UInt32) In arr_lstString
        lst.Clear()
      Next
      Return (False)
    End Try
    Return (retb)
  End Function
  ''' <summary>
  ''' Reads the keywords as an ordered sequence. Only the next expected keyword is looked for, and
  ''' once it is found the search moves on to the following one, so each list receives at most one
  ''' value. Example with keywords {"A","B"} and lines 'B=1', 'A=2', 'B=3': 'B=1' is skipped because
  ''' 'A' is expected, then list 0 gets 2 and list 1 gets 3. Keywords not found in this order keep
  ''' empty lists.
  ''' </summary>
  Public Function ReadBlockTXT_Order_keywords_retValue(ByVal lstInKeyWord As List(Of String), ByRef arr_lstString() As List(Of UInt32), ByVal path As String, ByRef Err As Boolean, ByRef ErrStr As String, Optional ByVal bClearLstBefore As Boolean = False) As Boolean
    '-------------------------------------------------------------
    ' Read and store in order of FIND in a list<String> array
    ' ATTENTION :IF A VALUE IS MISSING ITS LIST STAYS EMPTY !!!
    '-------------------------------------------------------------
    Dim KeyWordValue As String
    Dim retb As Boolean = False
    Dim IndexInList As UInt32 = 0
    Dim Index As Integer
    If Err Then Return (False)

    If arr_lstString.Length <> lstInKeyWord.Count Then
      ReDim arr_lstString(lstInKeyWord.Count - 1)
      For Index = 0 To arr_lstString.Length - 1
        arr_lstString(Index) = New List(Of UInt32)
      Next
    Else
      If bClearLstBefore Then
        For Each lst As List(Of UInt32) In arr_lstString
          lst.Clear()
        Next
      End If
    End If
    Try
      ' EX : "TextA=0x1234"
      ' Index_Max = 254 or 0xfe
      Dim RegExpAlone As New Regex("^([0-9a-zA-Z_]{1,255})=([0-9]{1,255}|[0]{1}[x]{1}[0-9a-fA-F]{1,255})$")
      Dim line As String
      Dim Splitstring() As String
      ' Read the file and display it line by line.
      Using objReader As New System.IO.StreamReader(path, System.Text.Encoding.Default)
        Do
          line = objReader.ReadLine()
          If IsNothing(line) Then Exit Do
          line = line.Trim
          If String.IsNullOrEmpty(line) Then Continue Do
          If (line(0) = ";") OrElse ((line(0) = "/") AndAlso (line.Length > 1) AndAlso (line(1) = "/")) Then
            Continue Do
          End If

          ' text without parenthesis
          If RegExpAlone.IsMatch(line) Then
            ' ok
          Else
            ErrStr = "Incorrect file" & path & " , line : '" & line & "'"
            Err = True
            Return (False)
          End If

          ' The bound check comes first, so after the last keyword is found the remaining lines
          ' are still validated by the pattern but no longer compared.
          If IndexInList < lstInKeyWord.Count AndAlso line.StartsWith(lstInKeyWord(IndexInList)) Then
            Splitstring = line.Split("=")
            ' value
            KeyWordValue = Splitstring(1)
            If KeyWordValue.StartsWith("0x") Or KeyWordValue.StartsWith("0X") Then
              KeyWordValue = KeyWordValue.Remove(0, 2)
              KeyWordValue = Convert.ToUInt32(KeyWordValue, 16)
              arr_lstString(IndexInList).Add(KeyWordValue)
              retb = True
            Else
              KeyWordValue = Convert.ToUInt32(KeyWordValue, 10)
              arr_lstString(IndexInList).Add(KeyWordValue)
              retb = True
            End If
            IndexInList += 1
          End If

        Loop
      End Using
    Catch ex As Exception
      ErrStr = "Can not read TXT file '" & path & "'"
      Err = True
      For Each lst As List(Of UInt32) In arr_lstString
        lst.Clear()
      Next
      Return (False)
    End Try
    Return (retb)
  End Function


#Region "Object file format"
  ''' <summary>
  ''' Loads an object file, whose path is FilePath and FileName joined with a backslash, into
  ''' MyObjectFile as one ObjectType per 'index,subindex=data' line. Blank lines and lines starting
  ''' with ';' are skipped. A format or conversion error stops at that line and keeps the objects
  ''' parsed before it, while an exception such as a missing file empties the list.
  ''' </summary>
  Public Sub ReadDriveObjectFileBis1(ByVal FilePath As String, ByVal FileName As String, ByVal MyObjectFile As ObjectFile, ByRef Err As Boolean, ByRef ErrStr As String)
    '-----------------------------------------------------------------------------------
    ' Object drive (communication)
    ' read the file "str___C0030000_0x1234=0x12345678" remove the start "str___"
    ' "$$$.obj"
    ' 0x1000,0=0;
    ' 0x1000,0=0x12345678;
    ' input : filepath,filename
    ' errStr contains error descr
    '-----------------------------------------------------------------------------------
    If Err Then Return
    Try
      ' Each of the three fields is either up to 10 decimal digits or a lowercase '0x' followed by
      ' 1 to 8 hex digits. Decimal data passes this pattern but is rejected by the size check
      ' below.
      Dim RegExpr1 As New Regex("^([0-9]{1,10}|[0]{1}[x]{1}[0-9a-fA-F]{1,8}),([0-9]{1,10}|[0]{1}[x]{1}[0-9a-fA-F]{1,8})=([0-9]{1,10}|[0]{1}[x]{1}[0-9a-fA-F]{1,8})$")
      ' Splitting on ',' or '=' turns '0x1000,0=0x1234' into '0x1000', '0' and '0x1234'.
      Dim splitter As New Regex(",|=")
      Dim strSplitted() As String
      Dim myObjTemp As ObjectType

      Dim line As String
      Dim NLine As UInt16

      ' Clearing first means the list holds only this file's entries, even when the read stops
      ' early on an error.
      MyObjectFile.ListObject.Clear()

      ' Read the file and display it line by line.
      Using objReader As New System.IO.StreamReader(FilePath & "\" & FileName)
        Do
          line = objReader.ReadLine()
          ' NLine is incremented before the end-of-file test and also for skipped lines, so it
          ' equals the 1-based file line number quoted in the error messages.
          NLine += 1
          If IsNothing(line) Then Exit Do
          line = line.Trim
          If String.IsNullOrEmpty(line) Then Continue Do
          If (line(0) = ";") Then Continue Do

          ' text without parenthesis
          If RegExpr1.IsMatch(line) Then
          Else
            Err = True
            ErrStr = "Error, incorrect file format 'xxx,xxx=xxx' , line number" & NLine.ToString
            Exit Do
          End If
          strSplitted = splitter.Split(line)

          ' index
          myObjTemp = New ObjectType()
          ' Err is passed through, so a conversion failure is recorded for the caller and also
          ' checked right away to stop the loop.
          myObjTemp.Index = ConvertStr_Uint32(strSplitted(0), Err, True)
          If Err Then
            ErrStr = "Conversion error : incorrect file format line number" & NLine.ToString
            Exit Do
          End If
          ' subindex
          myObjTemp.SubInd = ConvertStr_Uint32(strSplitted(1), Err, True)
          If Err Then
            ErrStr = "Conversion error : incorrect file format line number" & NLine.ToString
            Exit Do
          End If

          ' MUST start with "0x" for hexadecimal formats 
          If (strSplitted(2).StartsWith("0x") Or strSplitted(2).StartsWith("0X")) Then
            ' data type (Uint32,Uint16,uint8...)
            Select Case (strSplitted(2).Length - 2) / 2
              ' The number of hex digits after '0x', divided by 2 as a floating value, sets the
              ' size. '0x12' gives 1 (Unsigned8), '0x1234' gives 2 (Unsigned16) and '0x12345678'
              ' gives 4 (Unsigned32). '0x123' gives 1.5 and '0x123456' gives 3, and both are
              ' rejected, so leading zeros are significant.
              Case 1 : myObjTemp.Size = DataTypes.Unsigned8
              Case 2 : myObjTemp.Size = DataTypes.Unsigned16
              Case 4 : myObjTemp.Size = DataTypes.Unsigned32
              Case Else
                Err = True
                ErrStr = "error : incorrect file format (data must be written as '0xAA...', 0xAA'...' also indicate the object size (1,2 or 4)) line number " & NLine.ToString
                Exit Do
            End Select
          Else
            ' Data written in decimal carries no size and is rejected here.
            Err = True
            ErrStr = "error : incorrect file format (data must be written as '0xAA...', 0xAA'...' also indicate the object size) line number " & NLine.ToString
            Exit Do
          End If

          ' data
          myObjTemp.Data = ConvertStr_Uint32(strSplitted(2), Err, True)
          If Err Then
            ErrStr = "Conversion error : incorrect file format line number" & NLine.ToString
            Exit Do
          End If

          ' An entry is added only after all three fields have passed, so the list never holds a
          ' half-filled object.
          MyObjectFile.ListObject.Add(myObjTemp)
        Loop
      End Using
    Catch ex As Exception
      ' An exception discards everything read. The format errors above only exit the loop, so the
      ' earlier entries stay.
      MyObjectFile.ListObject.Clear()
      Err = True
      ErrStr = "Error reading objects file : " & ex.Message
    End Try
  End Sub
  ''' <summary>
  ''' Same parsing as ReadDriveObjectFileBis1, but the file is opened from a single full path given
  ''' by the caller.
  ''' </summary>
  Public Sub ReadDriveObjectFileBis2(ByVal FilePathName As String, ByVal MyObjectFile As ObjectFile, ByRef Err As Boolean, ByRef ErrStr As String)
    '-----------------------------------------------------------------------------------
    ' Object drive (communication)
    ' read the file "str___C0030000_0x1234=0x12345678" remove the start "str___"
    ' "$$$.obj"
    ' 0x1000,0=0;
    ' 0x1000,0=0x12345678;
    ' input : FilePathName (with full path)
    ' errStr contains error descr
    '-----------------------------------------------------------------------------------
    If Err Then Return
    Try
      Dim RegExpr1 As New Regex("^([0-9]{1,10}|[0]{1}[x]{1}[0-9a-fA-F]{1,8}),([0-9]{1,10}|[0]{1}[x]{1}[0-9a-fA-F]{1,8})=([0-9]{1,10}|[0]{1}[x]{1}[0-9a-fA-F]{1,8})$")
      Dim splitter As New Regex(",|=")
      Dim strSplitted() As String
      Dim myObjTemp As ObjectType

      Dim line As String
      Dim NLine As UInt16

      MyObjectFile.ListObject.Clear()

      ' Read the file and display it line by line.
      Using objReader As New System.IO.StreamReader(FilePathName)
        Do
          line = objReader.ReadLine()
          NLine += 1
          If IsNothing(line) Then Exit Do
          line = line.Trim
          If String.IsNullOrEmpty(line) Then Continue Do
          If (line(0) = ";") Then Continue Do

          ' text without parenthesis
          If RegExpr1.IsMatch(line) Then
          Else
            Err = True
            ErrStr = "Error, incorrect file format 'xxx,xxx=xxx' , line number" & NLine.ToString
            Exit Do
          End If
          strSplitted = splitter.Split(line)

          ' index
          myObjTemp = New ObjectType()
          myObjTemp.Index = ConvertStr_Uint32(strSplitted(0), Err, True)
          If Err Then
            ErrStr = "Conversion error : incorrect file format line number" & NLine.ToString
            Exit Do
          End If
          ' subindex
          myObjTemp.SubInd = ConvertStr_Uint32(strSplitted(1), Err, True)
          If Err Then
            ErrStr = "Conversion error : incorrect file format line number" & NLine.ToString
            Exit Do
          End If

          ' MUST start with "0x" for hexadecimal formats 
          If (strSplitted(2).StartsWith("0x") Or strSplitted(2).StartsWith("0X")) Then
            Select Case (strSplitted(2).Length - 2) / 2
              Case 1 : myObjTemp.Size = DataTypes.Unsigned8
              Case 2 : myObjTemp.Size = DataTypes.Unsigned16
              Case 4 : myObjTemp.Size = DataTypes.Unsigned32
              Case Else
                Err = True
                ErrStr = "error : incorrect file format (data must be written as '0xAA...', 0xAA'...' also indicate the object size (1,2 or 4)); line number " & NLine.ToString
                Exit Do
            End Select
          Else
            Err = True
            ErrStr = "error : incorrect file format (data must be written as '0xAA...', 0xAA'...' also indicate the object size) line number " & NLine.ToString
            Exit Do
          End If

          ' data
          myObjTemp.Data = ConvertStr_Uint32(strSplitted(2), Err, True)
          If Err Then
            ErrStr = "Conversion error : incorrect file format line number" & NLine.ToString
            Exit Do
          End If

          MyObjectFile.ListObject.Add(myObjTemp)
        Loop
      End Using
    Catch ex As Exception
      MyObjectFile.ListObject.Clear()
      Err = True
      ErrStr = "Errorreading objects file : " & ex.Message
    End Try
  End Sub
  ''' <summary>
  ''' Loads a test object file in which each line is either a set entry 'index,subindex=data' or a
  ''' test entry 'index,subindex?wait?data', keeping file order. Both shapes use the field rules and
  ''' size derivation of ReadDriveObjectFileBis1, and a test entry also records its wait time in
  ''' milliseconds.
  ''' </summary>
  Public Sub ReadDriveObject_TestObjectFileBis2(ByVal FilePathName As String, ByVal MyObjectFile As TestObjectFile, ByRef Err As Boolean, ByRef ErrStr As String)
    '-----------------------------------------------------------------------------------
    ' Object Test drive (communication)
    ' Soit manip (Thead "test" sur l'axe => attendre de la données (erreur en général) 
    ' Soit test succestion de parametre
    ' read the file "str___C0030000_0x1234=0x12345678" remove the start "str___"
    ' "$$$.obj"
    ' 0x1000,0=0; => Set 0 at object
    ' 0x1000,0=0x12345678; => set 0x12345678 at object
    ' 0x1000,0?1000?0x12345678 => wait 1000ms, value of object 0x12345678
    ' input : FilePathName (with full path)
    ' errStr contains error descr
    '-----------------------------------------------------------------------------------
    If Err Then Return
    Try
      Dim Regex1 As New Regex("^([0-9]{1,10}|[0]{1}[x]{1}[0-9a-fA-F]{1,8}),([0-9]{1,10}|[0]{1}[x]{1}[0-9a-fA-F]{1,8})=([0-9]{1,10}|[0]{1}[x]{1}[0-9a-fA-F]{1,8})$")
      Dim Splitter1 As New Regex(",|=")
      ' Regex2 is the test-entry shape, with four fields separated by ',' and '?'. The '?' is
      ' escaped because it is a quantifier in regular expressions.
      Dim Regex2 As New Regex("^([0-9]{1,10}|[0]{1}[x]{1}[0-9a-fA-F]{1,8}),([0-9]{1,10}|[0]{1}[x]{1}[0-9a-fA-F]{1,8})\?([0-9]{1,10}|[0]{1}[x]{1}[0-9a-fA-F]{1,8})\?([0-9]{1,10}|[0]{1}[x]{1}[0-9a-fA-F]{1,8})$")  'xxx,xxx?xxx?xxx
      Dim Splitter2 As New Regex(",|\?")
      Dim strSplitted() As String
      Dim myObjTemp As ObjectDrive_ObjectTestType
      Dim IsTestObject As Boolean
      Dim base As UInt32
      Dim line As String
      Dim NLine As UInt16

      MyObjectFile.ListObject.Clear()

      ' Read the file and display it line by line.
      Using objReader As New System.IO.StreamReader(FilePathName)
        Do
          line = objReader.ReadLine()
          NLine += 1
          If IsNothing(line) Then Exit Do
          line = line.Trim
          If String.IsNullOrEmpty(line) Then Continue Do
          If (line(0) = ";") Then Continue Do

          ' no test
          If Regex1.IsMatch(line) Then
            IsTestObject = False
          ElseIf Regex2.IsMatch(line) Then
            IsTestObject = True
          Else
            Err = True
            ErrStr = "Error, incorrect file format 'xxx,xxx=xxx' or 'xxx,xxx?xxx?xxx', line number" & NLine.ToString
            Exit Do
          End If
          myObjTemp = New ObjectDrive_ObjectTestType()
          If IsTestObject Then
            strSplitted = Splitter2.Split(line)
            myObjTemp.IsTestObject = True
            ' base is the position of the data field after splitting. 'index,subindex?wait?data'
            ' yields four parts with data at 3, and 'index,subindex=data' yields three with data
            ' at 2. Example: '0x1000,0?1000?0x12345678' gives wait 1000 and data 0x12345678 of
            ' size Unsigned32.
            base = 3
          Else
            strSplitted = Splitter1.Split(line)
            myObjTemp.IsTestObject = False
            base = 2
          End If

          ' index
          myObjTemp.Index = ConvertStr_Uint32(strSplitted(0), Err, True)
          If Err Then
            ErrStr = "Conversion error : incorrect file format line number" & NLine.ToString
            Exit Do
          End If
          ' subindex
          myObjTemp.SubInd = ConvertStr_Uint32(strSplitted(1), Err, True)
          If Err Then
            ErrStr = "Conversion error : incorrect file format line number" & NLine.ToString
            Exit Do
          End If

          ' Only test entries have a wait field; set entries keep WaitTime_ms at 0.
          If IsTestObject Then
            ' wait time
            myObjTemp.WaitTime_ms = ConvertStr_Uint32(strSplitted(2), Err, True)
            If Err Then
              ErrStr = "Conversion error : incorrect file format line number" & NLine.ToString
              Exit Do
            End If
          End If

          ' MUST start with "0x" for hexadecimal formats 
          If (strSplitted(base).StartsWith("0x") Or strSplitted(base).StartsWith("0X")) Then
            ' data type (Uint32,Uint16,uint8...)
            Select Case (strSplitted(base).Length - 2) / 2
              ' The same digit-count rule as in the plain reader, applied to the data field at
              ' base.
              Case 1 : myObjTemp.Size = DataTypes.Unsigned8
              Case 2 : myObjTemp.Size = DataTypes.Unsigned16
              Case 4 : myObjTemp.Size = DataTypes.Unsigned32
              Case Else
                Err = True
                ErrStr = "error : incorrect file format (data must be written as '0xAA...', 0XAA'...' also indicate the object size (1,2 or 4)); line number " & NLine.ToString
                Exit Do
            End Select
          Else
            Err = True
            ErrStr = "error : incorrect file format (data must be written as '0xAA...', 0XAA'...' also indicate the object size) line number " & NLine.ToString
            Exit Do
          End If

          ' data
          myObjTemp.Data = ConvertStr_Uint32(strSplitted(base), Err, True)
          If Err Then
            ErrStr = "Conversion error : incorrect file format line number" & NLine.ToString
            Exit Do
          End If

          MyObjectFile.ListObject.Add(myObjTemp)
        Loop
      End Using
    Catch ex As Exception
      MyObjectFile.ListObject.Clear()
      Err = True
      ErrStr = "Errorreading objects file : " & ex.Message
    End Try
  End Sub
#End Region

#Region " String Lib "

  ''' <summary>
  ''' Returns TextIn with every whitespace character removed, inner ones included, e.g. ' a b' plus
  ''' a tab gives 'ab'. A Nothing input makes Trim throw, and the Catch then returns Nothing.
  ''' </summary>
  Private Function TrimAll(ByVal TextIn As String) As String
    Dim regex As New Regex("\s") ' remove all spaces
    Try
      TrimAll = TextIn.Trim
      TrimAll = regex.Replace(TextIn, "")
    Catch ex As Exception
      TrimAll = TextIn
    End Try

  End Function

#End Region

End Class
