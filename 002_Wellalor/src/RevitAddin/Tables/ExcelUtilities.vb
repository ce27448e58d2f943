Imports System.Text.RegularExpressions

Namespace Wellalor.RevitAddin.Tables
Public Class ExcelUtilities

    Public Sub New()
        MyBase.New()
    End Sub
    'Helper functions to convert characters to Excel column naming. So 1 -> A, 27 -> AA
    Public Shared Function FromExcelColNameToInt(str As String) As Integer
        Dim returnValue As Integer = 0
        str = str.ToUpper()
        For pow = str.Length To 1 Step -1
            Try 'To prevent overflow occurs if String has a length higher than 7 (in Excel!)
                ' Each letter counts A=1 to Z=26 in base 26, so "AB" is 1*26+2 = 28. ToUpper above
                ' keeps lowercase letters in this range.
                returnValue += CInt((AscW(str(str.Length - pow)) - 64) * 26 ^ (pow - 1))
            Catch ex As Exception
                Beep()
            End Try
        Next
        Return returnValue
    End Function

    Public Shared Function IntConvertToExcelHeadLine(colNumber As Integer) As String
        Dim cRest As Integer, returnValue As String = ""
        If colNumber <= 26 Then
            Return ChrW(colNumber + 64)
        End If
        Do
            ' Remainder 0 stands for Z, so borrow one from the quotient. Example: 52 gives 2
            ' remainder 0, which becomes 1 and Z, so the result is "AZ".
            colNumber = Math.DivRem(colNumber, 26, cRest)
            If cRest = 0 Then
                colNumber -= 1
                cRest = 26
            End If
            'Something like Mod
            returnValue = ChrW(cRest + 64) & returnValue
        Loop While colNumber > 26
        returnValue = ChrW(colNumber + 64) & returnValue
        Return returnValue
    End Function
    Public Shared Function GetColumnName(cellReference As String) As String
        ' Create a regular expression to match the column name portion of the cell name. 
        Dim regex As New Regex("[A-Za-z]+")
        Dim match As Match = regex.Match(cellReference)

        Return match.Value
    End Function

    ' Given a cell name, parses the specified cell to get the row index. 
    Public Shared Function GetRowIndex(cellReference As String) As UInteger
        ' Create a regular expression to match the row index portion the cell name. 
        Dim regex As New Regex("\d+")
        Dim match As Match = regex.Match(cellReference)

        ' With no digits in the reference, Parse gets an empty string and throws FormatException.
        Return UInteger.Parse(match.Value)
    End Function
    Public Shared Function IsValidCellReference(ByVal cellReference As String) As Boolean
        ' Cell name validation using a regular expression.
        ' Between A1 ... XFD1048576, AA1, AA1048576 is allowed etc.
        Dim regex As String = "^([A-Za-z]{1,2}|[A-Wa-w][A-Za-z]{2}|[Xx][A-Ea-e][A-Za-z]|[Xx][Ff][A-Da-d])" + "(([1-9]{1}" + "[0-9]{0,5})|" + "(10[0-3]" + "[0-9]{4})|" + "(104[0-7][0-9]{3})|" + "(1048[0-4][0-9]{2})|" + "(10485[0-6][0-9]{1})|" + "(104857[0-6]))$"
        Dim re As Regex = New Regex(regex, RegexOptions.IgnoreCase)
        Return re.IsMatch(cellReference)
    End Function

End Class
Public Class NumItem
    Public Property FormattedToken As String
    Public ReadOnly Property FormattedString As String
        Get
            ' Built on every read, so later changes to the parts show up; a Nothing part adds
            ' nothing.
            Return Prefix + FormattedToken + Suffix
        End Get
    End Property
    Public Property Prefix As String
    Public Property Suffix As String
    Public Sub New(prefix As String, suffix As String, token As String)
        MyBase.New()
        Me.Prefix = prefix
        Me.Suffix = suffix
        FormattedToken = token
    End Sub
End Class

End Namespace
