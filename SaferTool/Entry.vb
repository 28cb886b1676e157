Imports DORVAFEN.Base


''' <summary>
''' Part of the DOT response class. Defines values for the search result (carrier name, DBA name, location, USDOT and docket numbers)
''' </summary>
Public Class Entry

    ''' <summary>
    ''' Details holds the result's field values and Refs its references. Each is created on its
    ''' first Set call.
    ''' </summary>
    Public Property Details As cPackedData
    Public Property Refs As cPackedData

    ''' <summary>
    ''' Gets a value from the Details packed record
    ''' </summary>
    ''' <param name="fldname"></param>
    ''' <returns></returns>
    Public Function GetItem(fldname As String) As String
        ' Reading before any SetItem returns an empty string and does not create the record.
        If Details IsNot Nothing Then
            Return Details(fldname, 0)
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Sets a value in the Details packed record
    ''' </summary>
    ''' <param name="fldname"></param>
    ''' <param name="value"></param>
    Public Sub SetItem(fldname As String, value As String)
        If Details Is Nothing Then
            ' Created with the same format and arguments as Refs, so both records behave alike.
            Details = New cPackedData("", Nothing, DORVAFEN.Base.Constants.PackedDataFormatsENUM.CSVFormat, Nothing, ",", False, "", False)
        End If
        Details(fldname, 0) = value
    End Sub

    ''' <summary>
    ''' Gets a value from the Refs packed record
    ''' </summary>
    ''' <param name="refname"></param>
    ''' <returns></returns>
    Public Function GetRef(refname As String) As String
        ' Reading before any SetRef returns an empty string and does not create the record.
        If Refs IsNot Nothing Then
            Return Refs(refname, 0)
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Sets an value in the Refs packed record
    ''' </summary>
    ''' <param name="refname"></param>
    ''' <param name="value"></param>
    Public Sub SetRef(refname As String, value As String)
        If Refs Is Nothing Then
            Refs = New cPackedData("", Nothing, DORVAFEN.Base.Constants.PackedDataFormatsENUM.CSVFormat, Nothing, ",", False, "", False)
        End If
        Refs(refname, 0) = value
    End Sub

End Class
