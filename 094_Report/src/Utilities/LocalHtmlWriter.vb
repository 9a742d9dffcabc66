' Builds HTML markup on a caller-supplied TextWriter without System.Web.UI, using enums for tag
' and attribute names. Attributes passed to AddAttribute wait in a pending list until
' RenderBeginTag writes them into the next opening tag and clears the list. Each opened tag name
' is pushed on a stack so that RenderEndTag emits closing tags in reverse order of opening. Write
' and WriteLine emit text between tags. Failures in the writing methods are rethrown as
' InvalidOperationException with a stage marker, and Close and Dispose pass through to the
' underlying writer.
Imports System.IO
Imports System.Text

Namespace Utilities
    ''' <summary>
    ''' Local HTML writer implementation (not referencing System.Web.UI)
    ''' Replaces System.Web.UI.HtmlTextWriter to avoid legacy .NET Framework dependencies
    ''' </summary>
    Public Class LocalHtmlWriter
        Implements IDisposable

        Public Const TagLeftChar As String = "<"
        Public Const SelfClosingTagEnd As String = "/>"

        ''' <summary>
        ''' Held for the life of this instance; Close and Dispose close and dispose this writer, so
        ''' the caller should not keep using it afterwards.
        ''' </summary>
        Private ReadOnly _writer As TextWriter
        ''' <summary>
        ''' Name and value pairs collected since the last RenderBeginTag. A list keeps insertion
        ''' order, and adding the same name twice writes that attribute twice.
        ''' </summary>
        Private ReadOnly _pendingAttributes As New List(Of KeyValuePair(Of String, String))()
        ''' <summary>
        ''' Names of the currently open tags, innermost on top. RenderEndTag pops from here, so the
        ''' nesting of the output follows the order of begin calls.
        ''' </summary>
        Private ReadOnly _tagStack As New Stack(Of String)()

        Public Sub New(writer As TextWriter)
            ' Rejecting a missing writer here lets every later method use _writer without its own
            ' null handling.
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            _writer = writer
        End Sub

        ''' <summary>
        ''' Defensive check that the underlying writer and the internal collections
        ''' are assigned before they are used.
        ''' </summary>
        Private Sub EnsureState(<System.Runtime.CompilerServices.CallerMemberName> Optional caller As String = "")
            ' The compiler fills caller with the calling member's name, so the message points at
            ' the public method that reached this check.
            If _writer Is Nothing Then
                Throw New InvalidOperationException("LocalHtmlWriter._writer is Nothing (called from " & caller & "). The underlying StreamWriter was never assigned - check ReportWriter.New.")
            End If
            If _pendingAttributes Is Nothing Then
                Throw New InvalidOperationException("LocalHtmlWriter._pendingAttributes is Nothing (called from " & caller & ").")
            End If
            If _tagStack Is Nothing Then
                Throw New InvalidOperationException("LocalHtmlWriter._tagStack is Nothing (called from " & caller & ").")
            End If
        End Sub

        ''' <summary>Add attribute to pending tag</summary>
        Public Sub AddAttribute(name As LocalHtmlWriterAttribute, value As String)
            ' Nothing is written yet; the attribute only takes effect on the next RenderBeginTag,
            ' whichever tag that is.
            EnsureState()
            _pendingAttributes.Add(New KeyValuePair(Of String, String)(GetAttributeName(name), value))
        End Sub

        ''' <summary>Start rendering begin tag with pending attributes</summary>
        Public Sub RenderBeginTag(tag As LocalHtmlWriterTag)
            ' stage is reassigned after each step so that the wrapped exception reports how far
            ' the method got before failing.
            Dim stage As String = "enter"
            Try
                EnsureState()
                stage = "after-EnsureState"
                ' Enum values outside the mapped list, such as a cast integer, come back as span
                ' rather than failing.
                Dim tagName As String = GetTagName(tag)
                stage = "after-GetTagName tagName=" & If(tagName Is Nothing, "<null>", tagName)
                Dim tagBuilder As New StringBuilder()
                tagBuilder.Append("<"c)
                tagBuilder.Append(If(tagName, "?"))
                stage = "after-tagAppend"

                ' Add pending attributes
                Dim attrCount As Integer = _pendingAttributes.Count
                ' Example: after AddAttribute(Align, "center") and AddAttribute(Width, "50%"),
                ' RenderBeginTag(Td) builds <td align="center" width="50%"> and then pushes td.
                For Each kvp In _pendingAttributes
                    tagBuilder.Append(" "c)
                    tagBuilder.Append(If(kvp.Key, ""))
                    tagBuilder.Append("="c)
                    tagBuilder.Append(""""c)
                    ' Values are always wrapped in double quotes and only the double quote is
                    ' replaced. For example, a"b becomes a&quot;b, and a null value gives name="".
                    tagBuilder.Append(EscapeAttribute(kvp.Value))
                    tagBuilder.Append(""""c)
                Next
                ' Clearing here scopes attributes to a single tag. If an exception is thrown
                ' inside the loop, the list is left intact and will still be pending on the next
                ' call.
                _pendingAttributes.Clear()

                tagBuilder.Append(">"c)
                stage = "after-StringBuilder attrCount=" & attrCount.ToString()
                Dim payload As String = tagBuilder.ToString()
                stage = "before-_writer.Write payloadLen=" & payload.Length.ToString()
                _writer.Write(payload)
                stage = "after-_writer.Write"
                ' The push happens only after a successful write, so a failed write leaves the
                ' stack unchanged. Every tag is pushed, including img and hr, so each begin needs
                ' a matching RenderEndTag to keep later end tags paired; for img that call writes
                ' </img>.
                _tagStack.Push(If(tagName, ""))
            Catch ex As Exception
                Throw New InvalidOperationException("LocalHtmlWriter.RenderBeginTag failed at stage [" & stage & _
                    "]. Writer=" & If(_writer Is Nothing, "<null>", _writer.GetType().FullName) & _
                    ", PendingAttrs=" & If(_pendingAttributes Is Nothing, "<null>", _pendingAttributes.Count.ToString()) & _
                    ", TagStack=" & If(_tagStack Is Nothing, "<null>", _tagStack.Count.ToString()) & _
                    ". Inner: " & ex.GetType().Name & ": " & ex.Message, ex)
            End Try
        End Sub

        ''' <summary>Close the current tag</summary>
        Public Sub RenderEndTag()
            Dim stage As String = "enter"
            Try
                EnsureState()
                stage = "after-EnsureState"
                ' Calling RenderEndTag with no open tag writes nothing and raises no error.
                If _tagStack.Count > 0 Then
                    Dim tagName As String = _tagStack.Pop()
                    stage = "before-_writer.Write tagName=" & If(tagName Is Nothing, "<null>", tagName)
                    _writer.Write("</" & tagName & ">")
                    stage = "after-_writer.Write"
                End If
            Catch ex As Exception
                Throw New InvalidOperationException("LocalHtmlWriter.RenderEndTag failed at stage [" & stage & _
                    "]. Writer=" & If(_writer Is Nothing, "<null>", _writer.GetType().FullName) & _
                    ", TagStack=" & If(_tagStack Is Nothing, "<null>", _tagStack.Count.ToString()) & _
                    ". Inner: " & ex.GetType().Name & ": " & ex.Message, ex)
            End Try
        End Sub

        ''' <summary>Write content directly</summary>
        Public Sub Write(value As String)
            Dim stage As String = "enter"
            Try
                EnsureState()
                stage = "before-_writer.Write"
                ' A null value writes nothing. Text is written unchanged with no escaping, so any
                ' markup in value appears verbatim in the output.
                _writer.Write(If(value, String.Empty))
                stage = "after-_writer.Write"
            Catch ex As Exception
                Throw New InvalidOperationException("LocalHtmlWriter.Write failed at stage [" & stage & _
                    "]. Writer=" & If(_writer Is Nothing, "<null>", _writer.GetType().FullName) & _
                    ", ValueLen=" & If(value Is Nothing, "<null>", value.Length.ToString()) & _
                    ". Inner: " & ex.GetType().Name & ": " & ex.Message, ex)
            End Try
        End Sub

        ''' <summary>Write content and newline</summary>
        Public Sub WriteLine(value As String)
            Dim stage As String = "enter"
            Try
                EnsureState()
                stage = "before-_writer.Write"
                ' Text and line break go out in a single Write call, so a failure cannot leave the
                ' text written without its newline.
                Dim toWrite As String = (If(value, String.Empty)) & Environment.NewLine
                _writer.Write(toWrite)
                stage = "after-_writer.Write"
            Catch ex As Exception
                Throw New InvalidOperationException("LocalHtmlWriter.WriteLine failed at stage [" & stage & _
                    "]. Writer=" & If(_writer Is Nothing, "<null>", _writer.GetType().FullName) & _
                    ", ValueLen=" & If(value Is Nothing, "<null>", value.Length.ToString()) & _
                    ". Inner: " & ex.GetType().Name & ": " & ex.Message, ex)
            End Try
        End Sub

        ''' <summary>Flush the underlying writer</summary>
        Public Sub Flush()
            ' EnsureState runs outside the Try, so its own InvalidOperationException reaches the
            ' caller unwrapped; only failures from the underlying Flush get the extra message.
            EnsureState("Flush")
            Try
                _writer.Flush()
            Catch ex As Exception
                Throw New InvalidOperationException("LocalHtmlWriter.Flush failed: " & ex.Message, ex)
            End Try
        End Sub

        ''' <summary>Close the writer</summary>
        Public Sub Close()
            ' Close and Dispose skip EnsureState and simply return when no writer is assigned.
            If _writer Is Nothing Then Return
            ' Exceptions from the underlying writer are wrapped and rethrown; Close can still be
            ' followed by Dispose.
            Try
                _writer.Close()
            Catch ex As Exception
                Throw New InvalidOperationException("LocalHtmlWriter.Close failed: " & ex.Message, ex)
            End Try
        End Sub

        ''' <summary>Dispose resources</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Disposing this object disposes the TextWriter passed to the constructor, including
            ' any stream beneath it that the writer itself disposes.
            If _writer Is Nothing Then Return
            Try
                _writer.Dispose()
            Catch ex As Exception
                Throw New InvalidOperationException("LocalHtmlWriter.Dispose failed: " & ex.Message, ex)
            End Try
        End Sub

        ''' <summary>Get HTML tag name from enum</summary>
        Private Shared Function GetTagName(tag As LocalHtmlWriterTag) As String
            Select Case tag
                Case LocalHtmlWriterTag.Html : Return "html"
                Case LocalHtmlWriterTag.Head : Return "head"
                Case LocalHtmlWriterTag.Title : Return "title"
                Case LocalHtmlWriterTag.Body : Return "body"
                Case LocalHtmlWriterTag.H1 : Return "h1"
                Case LocalHtmlWriterTag.H2 : Return "h2"
                Case LocalHtmlWriterTag.H3 : Return "h3"
                Case LocalHtmlWriterTag.H4 : Return "h4"
                Case LocalHtmlWriterTag.H5 : Return "h5"
                Case LocalHtmlWriterTag.H6 : Return "h6"
                Case LocalHtmlWriterTag.Img : Return "img"
                Case LocalHtmlWriterTag.Table : Return "table"
                Case LocalHtmlWriterTag.Tr : Return "tr"
                Case LocalHtmlWriterTag.Td : Return "td"
                Case LocalHtmlWriterTag.Tbody : Return "tbody"
                Case LocalHtmlWriterTag.Div : Return "div"
                Case LocalHtmlWriterTag.Hr : Return "hr"
                Case LocalHtmlWriterTag.Center : Return "center"
                Case LocalHtmlWriterTag.B : Return "b"
                ' Fallback for values the cases do not name.
                Case Else : Return "span"
            End Select
        End Function

        ''' <summary>Get attribute name from enum</summary>
        Private Shared Function GetAttributeName(name As LocalHtmlWriterAttribute) As String
            Select Case name
                Case LocalHtmlWriterAttribute.Align : Return "align"
                Case LocalHtmlWriterAttribute.Border : Return "border"
                Case LocalHtmlWriterAttribute.Width : Return "width"
                Case LocalHtmlWriterAttribute.Style : Return "style"
                Case LocalHtmlWriterAttribute.Colspan : Return "colspan"
                ' Unmapped attribute values are written under this generic name, and the value is
                ' still escaped as usual.
                Case Else : Return "data-attr"
            End Select
        End Function

        ''' <summary>Escape attribute values</summary>
        Private Shared Function EscapeAttribute(value As String) As String
            ' Example: a null value gives an empty string, so the tag gets name="" as the
            ' attribute loop notes.
            If value Is Nothing Then Return String.Empty
            Return value.Replace("""", "&quot;")
        End Function
    End Class

    ''' <summary>HTML tag enum for local HTML writer</summary>
    Public Enum LocalHtmlWriterTag
        ''' <summary>
        ''' The names map to strings by explicit cases in GetTagName, so reordering members changes
        ''' their integer values but not the emitted tag names.
        ''' </summary>
        Html
        Head
        Title
        Body
        H1
        H2
        H3
        H4
        H5
        H6
        Img
        Table
        Tr
        Td
        Tbody
        Div
        Hr
        Center
        B
    End Enum

    ''' <summary>HTML attribute enum for local HTML writer</summary>
    Public Enum LocalHtmlWriterAttribute
        ''' <summary>
        ''' Each member needs a case in GetAttributeName; a member added without one is written as
        ''' data-attr.
        ''' </summary>
        Align
        Border
        Width
        Style
        Colspan
    End Enum

End Namespace
