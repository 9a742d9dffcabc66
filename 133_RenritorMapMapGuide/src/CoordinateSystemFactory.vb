Imports OSGeo.MapGuide
Imports Renritor.CoordinateSystem.API

Namespace Global.Renritor.CoordinateSystem.Factory
    ''' <summary>
    ''' The coordinate systems of the map server's catalog (made from their well-known text) and the
    ''' transformations between them.
    ''' </summary>
    Public Class CoordinateSystemFactory
        ''' <summary>
        ''' Each call builds a new catalog object, and no state is kept between calls.
        ''' </summary>
        Public Function CoordinateSystems() As ICoordinateSystems
            Return New MapGuideCoordinateSystems()
        End Function

        Public Function Transformations() As ITransformations
            Return New MapGuideTransformations()
        End Function
    End Class

    Friend Class MapGuideCoordinateSystem
        Implements ICoordinateSystem

        ''' <summary>
        ''' The well-known text the system was created from, kept beside the name.
        ''' </summary>
        Friend ReadOnly Wkt As String
        Private ReadOnly mName As String

        Friend Sub New(ByVal wkt As String, ByVal name As String)
            Me.Wkt = wkt
            mName = name
        End Sub

        Public ReadOnly Property Name() As String Implements ICoordinateSystem.Name
            Get
                Return mName
            End Get
        End Property
    End Class

    Friend Class MapGuideCoordinateSystems
        Implements ICoordinateSystems

        ''' <summary>
        ''' The map server parses the text. The system's code becomes the name, so two different
        ''' texts for the same code give equal names. A server MgException is rethrown as
        ''' CoordinateSystemException with the same message.
        ''' </summary>
        Public Function CreateFromWKT(ByVal wkt As String) As ICoordinateSystem Implements ICoordinateSystems.CreateFromWKT
            Try
                Dim system As MgCoordinateSystem = New MgCoordinateSystemFactory().Create(wkt)
                Return New MapGuideCoordinateSystem(wkt, system.GetCsCode())
            Catch ex As MgException
                Throw New CoordinateSystemException(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' The code is turned into well-known text and passed through CreateFromWKT. The name is
        ''' the code the server reports for that text, which may differ from the argument. Errors
        ''' raised inside CreateFromWKT already arrive as CoordinateSystemException and are not
        ''' caught here.
        ''' </summary>
        Public Function CreateFromCode(ByVal code As String) As ICoordinateSystem Implements ICoordinateSystems.CreateFromCode
            Try
                Return CreateFromWKT(New MgCoordinateSystemFactory().ConvertCoordinateSystemCodeToWkt(code))
            Catch ex As MgException
                Throw New CoordinateSystemException(ex.Message)
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Geometry stays as it is between systems of one name; the catalog converts nothing else, so
    ''' there is no transformation between other systems.
    ''' </summary>
    Friend Class MapGuideTransformations
        Implements ITransformations

        ''' <summary>
        ''' Names are compared ordinally and ignoring case, so "LL84" and "ll84" give the identity
        ''' transformation. A missing system on either side gives Nothing.
        ''' </summary>
        Public Function Create(ByVal source As ICoordinateSystem, ByVal target As ICoordinateSystem) As ITransformation Implements ITransformations.Create
            If source Is Nothing OrElse target Is Nothing OrElse Not String.Equals(source.Name, target.Name, StringComparison.OrdinalIgnoreCase) Then
                Return Nothing
            End If
            Return New IdentityTransformation()
        End Function

        ''' <summary>
        ''' When throwWhenNone is set and no transformation exists, the message is "source -&gt;
        ''' target", with a missing system written as empty text, for example " -&gt; LL84".
        ''' </summary>
        Public Function Create(ByVal source As ICoordinateSystem, ByVal target As ICoordinateSystem, ByVal throwWhenNone As Boolean) As ITransformation Implements ITransformations.Create
            Dim transformation As ITransformation = Create(source, target)
            If transformation Is Nothing AndAlso throwWhenNone Then
                Throw New CoordinateSystemException(If(source Is Nothing, "", source.Name) & " -> " & If(target Is Nothing, "", target.Name))
            End If
            Return transformation
        End Function
    End Class

    ''' <summary>
    ''' Both methods hand back the very instance passed in, so the caller's input and result are one
    ''' object.
    ''' </summary>
    Friend Class IdentityTransformation
        Implements ITransformation

        Public Function Transform(ByVal polygon As Renritor.Graphic.Polygon) As Renritor.Graphic.Polygon Implements ITransformation.Transform
            Return polygon
        End Function

        Public Function Transform(ByVal point As Renritor.Graphic.Point) As Renritor.Graphic.Point Implements ITransformation.Transform
            Return point
        End Function
    End Class
End Namespace
