Option Explicit On
Module Comm

  ''' <summary>
  ''' Lists each row with parentID 0, followed by the rows whose parentID is its classID, skipping
  ''' rows that are their own parent.
  ''' </summary>
  Public Function GetAclass(ByVal childstr As String, ByVal objset As DataRead) As DataSet
    Dim dtclassAll As New DataSet
    ' Copy then Clear keeps the template's tables and columns but none of its rows.
    dtclassAll = bl.mydata.Getsetset.Copy
    dtclassAll.Clear()
    For Each drClass As DataRow In objset.Getsetset.Tables(0).Rows
      If drClass("parentID") = 0 Then
        dtclassAll.Tables(0).Rows.Add(drClass.ItemArray)
        For Each drSClass As DataRow In objset.Getsetset.Tables(0).Rows
          If drSClass("parentID") = drClass("classID") And Not drSClass("parentID") = drSClass("classID") Then
            ' The prefix is also written into objset's own row.
            drSClass("class") = childstr & "├" & drSClass("class")
            dtclassAll.Tables(0).Rows.Add(drSClass.ItemArray)
          End If
        Next
      Else
        Continue For
      End If
    Next
    Return dtclassAll
  End Function
End Module
