''' <summary>
''' Two shared search helpers return the zero-based position of a value, or -1 when it is absent.
''' One scans a single column of a two-dimensional array row by row. The other walks an ArrayList,
''' matching string and integer entries by value and array entries element by element. Neither keeps
''' any state between calls.
''' </summary>
Public Class ArrayUtility

    ''' <summary>
    ''' 根据指定rank,获取指定索引
    ''' </summary>
    ''' <param name="aArray">二维数组</param>
    ''' <param name="Obj">要查找的信息</param>
    ''' <param name="iCol">指定第几层进行查找</param>
    ''' <returns>返回索引(未查到到返回-1)</returns>
    Public Overloads Shared Function IndexOfTwoRankArray(ByVal aArray(,) As Object, _
                                                         ByVal Obj As Object, _
                                                         ByVal iCol As Integer) As Integer

        Dim iTemp As Integer
        Dim iCount As Integer
        Dim intIndex As Integer

        ' iCol is used as the column index. A negative value or one past the last column returns
        ' -1 without scanning.
        If iCol > aArray.GetLength(1) - 1 OrElse iCol < 0 Then
            iTemp = 1
        Else
            iTemp = 0
        End If

        If iTemp <> 0 Then Return -1

        ' Rows run along dimension 0. The scan stops at the first match, so duplicate values give
        ' the earliest row.
        iCount = aArray.GetLength(0) - 1

        For intIndex = 0 To iCount
            If aArray(intIndex, iCol) = Obj Then
                Return intIndex
            End If
        Next

        Return -1

    End Function


    ''' <summary>
    ''' 取得对象在列表中的索引(未查到返回-1)
    ''' </summary>
    Public Overloads Shared Function IndexOfArray(ByVal ary As ArrayList, ByVal obj As Object) As Integer

        Dim bIsOk As Boolean
        Dim i As Integer

        For i = 0 To ary.Count - 1

            Dim val As Object = ary(i)

            ' An array entry matches when each of its elements equals obj's element at the same
            ' index, so obj may be longer: {1,2} matches {1,2,3}.
            If TypeOf val Is Array Then

                bIsOk = True

                Dim j As Integer
                For j = 0 To DirectCast(val, Array).Length - 1
                    If Not TypeOf obj Is Array OrElse j >= DirectCast(obj, Array).Length OrElse val(j) <> obj(j) Then
                        bIsOk = False
                        Exit For
                    End If
                Next
                If bIsOk Then Exit For

            ElseIf TypeOf val Is String OrElse TypeOf val Is Integer Then
                If val = obj Then
                    bIsOk = True
                    Exit For
                End If
            End If

        Next

        ' Exit For leaves i on the matching entry, so i is returned directly.
        If bIsOk Then Return i Else Return -1

    End Function
End Class
