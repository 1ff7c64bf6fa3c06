Namespace Chars
''' <summary>
''' Single-character constants for building and splitting names, paths and lists.
''' </summary>
Friend Module mChars
    '==== C O N S T A N T S ==(START)== 
    Public Const chZero As Char = "0"c
    Public Const chSpace As Char = " "c
    Public Const chColon As Char = ":"c
    Public Const chComma As Char = ","c
    Public Const chUnderscore As Char = "_"c
    Public Const chPeriod As Char = "."c
    ''' <summary>
    ''' chSlash is the backslash path separator; chFWSlash is the forward slash.
    ''' </summary>
    Public Const chSlash As Char = "\"c
    Public Const chDash As Char = "-"c
    Public Const chFWSlash As Char = "/"c
    Public Const chOpenBracket As Char = "("c
    Public Const chCloseBracket As Char = ")"c
    Public Const chOpenSqwBracket As Char = "["c
    Public Const chCloseSqwBracket As Char = "]"c
    Public Const chQuotes As Char = """"c
    Public Const chEqual As Char = "="c
    '==== C O N S T A N T S ==( E N D )== 

    '==== E N U M S ==(START)== 

    '==== E N U M S ==( E N D )== 

    '==== F U N C T I O N S ==( P R O T O T Y P E S )== 

    '==== (END) F U N C T I O N S ==( P R O T O T Y P E S )== 

    '==== T Y P E S ==(START)== 

    '==== T Y P E S ==( E N D )== 

    '==== V A R I A B L E S ==(START)== 

    '==== V A R I A B L E S ==( E N D )== 

    '==== F U N C T I O N S ==(START)== 

    '==== (END) F U N C T I O N S ==(START)== 
End Module 'mChars
End Namespace
