' Sorts an array of text into ascending order with a bubble sort and returns the sorted array.
Option Strict Off
Option Explicit On
Public Module TextBubbleSort
    Function BubbleSort(ByVal TextList() As Object) As String()
        Dim NotAllSorted As Boolean
        Dim HoldString As String
        Dim NumberItems As Integer
        Dim ItemList() As String
        Dim ItemCount As Integer

        HoldString = ""

        NotAllSorted = False

        NumberItems = UBound(TextList)

        ReDim ItemList(NumberItems)

        ItemList = TextList

        While NotAllSorted = False
            NotAllSorted = True

            ' Each pass carries the largest remaining item to the end, so the next pass can stop
            ' one slot earlier; with one item the bound drops to -1 and no pass runs.
            NumberItems = NumberItems - 1

            For ItemCount = 0 To NumberItems

                If ItemList(ItemCount) > ItemList(ItemCount + 1) Then
                    'swap them

                    HoldString = ItemList(ItemCount)

                    ItemList(ItemCount) = ItemList(ItemCount + 1)

                    ItemList(ItemCount + 1) = HoldString

                    NotAllSorted = False
                End If
            Next ItemCount
        End While

        BubbleSort = ItemList
    End Function
End Module
