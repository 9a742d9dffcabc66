' Sorting helpers that work in place on the caller's arrays. SortByValuesInRow bubble-sorts the
' rows of a two-dimensional Double array, indexed column first, by the values in one column. The
' three quicksorts share one scheme: a random pivot inside the inclusive range Min to max, a
' hole-filling partition, then recursion on each side. They differ only in element type and sort
' key (the value itself, a sample line's m_Station, or a section point's m_Offset), and all of
' them sort ascending. Min and Swap are small late-bound helpers.
Option Strict Off
Option Explicit On 

Public Module SortFunctions
    ''' <summary>
    ''' Makes passes over adjacent row pairs until one whole pass makes no swap, exchanging whole
    ''' rows of NumberOfColumns values. Rows with equal keys are never swapped, so they keep their
    ''' order. Example with key column 3, 1, 2: the first pass gives 1, 3, 2 and then 1, 2, 3, and
    ''' the second pass finds nothing to swap and ends.
    ''' </summary>
    Public Sub SortByValuesInRow(ByRef CA(,) As Double, ByVal ColumnIndexToSortBy As Integer, ByVal NumberOfColumns As Integer, ByVal RowCount As Integer)
        Dim SwapFound As Boolean
        Dim StoreRow() As Double
        Dim nRow As Integer
        Dim nCol As Integer
        Dim nCol2 As Integer

        If (RowCount > 0) Then
            SwapFound = False
            ' SwapFound is set True at the start of each pass and cleared by any swap, so True
            ' here means the last pass made no swaps.
            While SwapFound = False
                SwapFound = True
                For nRow = 0 To RowCount - 2
                    If CA(ColumnIndexToSortBy, nRow) > CA(ColumnIndexToSortBy, nRow + 1) Then
                        ReDim StoreRow(NumberOfColumns - 1)
                        For nCol = 0 To NumberOfColumns - 1
                            StoreRow(nCol) = CA(nCol, nRow)
                        Next nCol
                        For nCol2 = 0 To NumberOfColumns - 1
                            CA(nCol2, nRow) = CA(nCol2, nRow + 1)
                            CA(nCol2, nRow + 1) = StoreRow(nCol2)
                        Next nCol2
                        SwapFound = False
                    End If
                Next
            End While
        End If
    End Sub

    ''' <summary>
    ''' Sorts List in place between the inclusive indexes Min and max; because an array is a
    ''' reference, the caller sees the result.
    ''' </summary>
    Sub QuickSort(ByVal List() As Object, ByVal Min As Double, ByVal max As Double)
        'Note - List(X) must not be less than List(Min) - be sure to use a boolean if condition to insure
        'Note - List (X) can not exceed the end of the list List(Max)
        Dim i As Double
        Dim s As Double
        Dim v As Double
        Dim PivotIdx As Integer

        If Min >= max Then Exit Sub

        ' Picks a random index in Min to max, e.g. Min 0, max 4 and Rnd 0.7 give Int(3.5) = 3.
        PivotIdx = Int((max - Min + 1) * Rnd() + Min)

        ' The pivot value is lifted out and List(Min) is copied into its slot, so index Min
        ' becomes the first free slot (the hole) for the partition.
        v = List(PivotIdx)
        List(PivotIdx) = List(Min)

        s = Min
        i = max

        ' From the right, i skips values at or above the pivot and moves the first smaller value
        ' into the hole at s, which makes i the hole. From the left, s skips smaller values and
        ' moves the first value at or above the pivot into the hole at i. When the two scans meet,
        ' the labels below drop the pivot into whichever slot is free.
        Do
            While List(i) >= v
                i = i - 1
                If i <= s Then GoTo Pivot
            End While
            List(s) = List(i)
            s = s + 1
            If s >= i Then GoTo Pivot1
            While List(s) < v
                s = s + 1
                If s >= i Then GoTo Pivot
            End While
            If s >= i Then
                GoTo Pivot1
            Else
                List(i) = List(s)
            End If
        Loop

Pivot:
        List(s) = v
        GoTo QSSkip1

Pivot1:
        List(i) = v
        s = i

QSSkip1:
        ' The pivot now sits at s, with smaller values to its left and values at or above it to
        ' its right, so each side is sorted on its own.
        Call QuickSort(List, Min, s - 1)

        Call QuickSort(List, s + 1, max)

        Exit Sub
    End Sub

    Sub QuickSortSampleLines(ByRef List() As C3DFuncs.SampleLineData, ByVal Min As Double, ByVal max As Double)
        'Note - List(X) must not be less than List(Min) - be sure to use a boolean if condition to insure
        'Note - List (X) can not exceed the end of the list List(Max)
        Dim SampleLineDataObj As C3DFuncs.SampleLineData
        Dim i As Double
        Dim s As Double
        Dim PivotIdx As Integer

        If Min >= max Then Exit Sub

        PivotIdx = Int((max - Min + 1) * Rnd() + Min)

        ' Uses the same partition as QuickSort but keys on m_Station and moves whole
        ' SampleLineData elements.
        SampleLineDataObj = List(PivotIdx)
        List(PivotIdx) = List(Min)

        s = Min
        i = max

        Do
            While List(i).m_Station >= SampleLineDataObj.m_Station
                i = i - 1
                If i <= s Then GoTo Pivot
            End While
            List(s) = List(i)
            s = s + 1
            While List(s).m_Station < SampleLineDataObj.m_Station
                s = s + 1
                If s >= i Then GoTo Pivot1
            End While
            If s >= i Then
                GoTo Pivot1
            Else
                List(i) = List(s)
            End If
        Loop

Pivot:
        List(s) = SampleLineDataObj
        GoTo QSSkip1

Pivot1:
        List(i) = SampleLineDataObj
        s = i

QSSkip1:
        Call QuickSortSampleLines(List, Min, s - 1)

        Call QuickSortSampleLines(List, s + 1, max)

        Exit Sub
    End Sub

    Sub QuickSortSampleLineVertices(ByRef SectionDataObj As C3DFuncs.SectionData, ByVal Min As Double, ByVal max As Double)
        'Note - List(X) must not be less than List(Min) - be sure to use a boolean if condition to insure
        'Note - List (X) can not exceed the end of the list List(Max)
        Dim SectionPointLocation As C3DFuncs.SectionPointLocation
        Dim i As Double
        Dim s As Double
        Dim PivotIdx As Integer

        If Min >= max Then Exit Sub

        PivotIdx = Int((max - Min + 1) * Rnd() + Min)

        ' Uses the same partition again, keyed on each section point's m_Offset and moving
        ' elements within SectionDataObj.m_Points.
        SectionPointLocation = SectionDataObj.m_Points(PivotIdx)
        SectionDataObj.m_Points(PivotIdx) = SectionDataObj.m_Points(Min)

        s = Min
        i = max

        Do
            While SectionDataObj.m_Points(i).m_Offset >= SectionPointLocation.m_Offset
                i = i - 1
                If i <= s Then GoTo Pivot
            End While
            SectionDataObj.m_Points(s) = SectionDataObj.m_Points(i)
            s = s + 1
            If s >= i Then GoTo Pivot1
            While SectionDataObj.m_Points(s).m_Offset < SectionPointLocation.m_Offset
                s = s + 1
                If s >= i Then GoTo Pivot
            End While
            If s >= i Then
                GoTo Pivot1
            Else
                SectionDataObj.m_Points(i) = SectionDataObj.m_Points(s)
            End If
        Loop

Pivot:
        SectionDataObj.m_Points(s) = SectionPointLocation
        GoTo QSSkip1

Pivot1:
        SectionDataObj.m_Points(i) = SectionPointLocation
        s = i

QSSkip1:
        Call QuickSortSampleLineVertices(SectionDataObj, Min, s - 1)

        Call QuickSortSampleLineVertices(SectionDataObj, s + 1, max)

        Exit Sub
    End Sub

    ''' <summary>
    ''' Uses a late-bound less-than under Option Strict Off; on a tie the second argument is
    ''' returned.
    ''' </summary>
    Public Function Min(ByVal first As Object, ByVal second As Object) As Object
        If first < second Then
            Min = first
        Else
            Min = second
        End If
    End Function

    ''' <summary>
    ''' Exchanges the caller's two variables through ByRef and always returns True.
    ''' </summary>
    Public Function Swap(ByRef first As Object, ByRef second As Object) As Boolean
        Dim t As Object
        t = first
        first = second
        second = t
        Swap = True
    End Function

End Module
