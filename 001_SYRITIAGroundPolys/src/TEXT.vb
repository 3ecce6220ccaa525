' Holds the text attributes

Friend Class TEXT

    Friend Scale As Double 'scale factor for text
    Friend Name As String 'text contents
    Friend Type As String 'text style

    ''' <summary>
    ''' Stores the arguments unchecked, so null strings and a zero or negative scale stay as
    ''' given.
    ''' </summary>
    Friend Sub New(ByVal scale_ As Double, ByVal name_ As String, ByVal type_ As String)
        Scale = scale_
        Name = name_
        Type = type_
    End Sub


End Class
