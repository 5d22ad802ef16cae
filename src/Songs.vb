' Keeps a keyed set of Song objects and defines the Song record that holds each one. Songs are
' stored in a Collection that is created on first use and keyed by ArtistSongName, so a song can
' be found by name or by its 1-based position; both IsItem overloads test for presence by catching
' the lookup error. A Song carries its name, tempo, loop flag, attachment and eight raw byte
' sections. Each section setter raises that section's changed flag only while Loaded is True,
' which separates later edits from data assigned before the song was marked loaded.
Option Strict On
Option Explicit On 

Class Songs

    Private moCol As Collection

    ''' <summary>
    ''' Creating the collection lazily lets every member use it without a constructor and keeps it
    ''' non-null after the first read.
    ''' </summary>
    Private ReadOnly Property Col() As Collection
        Get
            If moCol Is Nothing Then
                moCol = New Collection()
            End If
            Col = moCol
        End Get
    End Property

    ''' <summary>
    ''' SongId is accepted as a Long but stored with CInt, so a value outside the Integer range
    ''' throws and ends up in the Catch below.
    ''' </summary>
    Public Sub Add(ByVal NewSong As Song, _
        Optional ByVal SongId As Long = -1)

        Try

            ' Get an Id if necessary
            If SongId = -1 Then
                ' Uses the count before the add, so songs added to an empty set without ids get 0,
                ' 1, 2 and so on; with 3 songs present, the new one gets 3.
                SongId = Col.Count
            End If
            ' The id is written to the passed object before the add, so it stays set even if the
            ' add then fails.
            NewSong.SongId = CInt(SongId)

            ' Add the song to the collection
            Col.Add(NewSong, NewSong.ArtistSongName)
        Catch
            ' Collection.Add throws when ArtistSongName is already used as a key, and lands here;
            ' the user sees a message box, the song is not added, and the caller is not told.
            MsgBox("Error adding to collection occurred.")
        End Try

    End Sub

    ''' <summary>
    ''' Index is a 1-based position in the Collection, not a SongId.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)
        Col.Remove(Index)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Count = Col.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns the same collection object this class uses, so adding or removing through it changes
    ''' this set directly.
    ''' </summary>
    Public ReadOnly Property Items() As Collection
        Get
            Items = Col
        End Get
    End Property

    ''' <summary>
    ''' Collection string keys are case-insensitive, and a missing name throws instead of returning
    ''' Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal ArtistSongName As String) As Song
        Get
            Item = CType(Col.Item(ArtistSongName), Song)
        End Get
    End Property

    ''' <summary>
    ''' Position is 1-based, and an out-of-range index throws.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As Song
        Get
            Item = CType(Col.Item(Index), Song)
        End Get
    End Property

    ''' <summary>
    ''' Return True exits before the label, so the label is reached only when Col.Item throws for a
    ''' position that doesn't exist.
    ''' </summary>
    Public ReadOnly Property IsItem(ByVal Index As Integer) As Boolean
        Get
            On Error GoTo AbortToUser
            Dim oItem As Song = CType(Col.Item(Index), Song)
            Return True
AbortToUser:
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Same probe as the Integer overload, but by key, so a name that was never added gives False.
    ''' </summary>
    Public ReadOnly Property IsItem(ByVal ArtistSongName As String) As Boolean
        Get
            On Error GoTo AbortToUser
            Dim oItem As Song = CType(Col.Item(ArtistSongName), Song)
            Return True
AbortToUser:
            Return False
        End Get
    End Property

    Class Song
        ' Property variables
        Private msSectionNames As String = "IVPCCBSO"
        Private msArtistSongName As String = ""
        Private msAttachment As String = ""
        Private mbLoopSong As Boolean = False
        ''' <summary>
        ''' Tempo used until one is assigned.
        ''' </summary>
        Private miBPM As Integer = 100
        Private miSongId As Integer = 0
        ''' <summary>
        ''' Gates the section change flags: assignments made while this is False leave them
        ''' untouched.
        ''' </summary>
        Private mbLoaded As Boolean = False

        ''' <summary>
        ''' Each section is Nothing until assigned, and the getters return it as is.
        ''' </summary>
        Private moSectionAData As Byte()
        Private moSectionBData As Byte()
        Private moSectionCData As Byte()
        Private moSectionDData As Byte()
        Private moSectionEData As Byte()
        Private moSectionFData As Byte()
        Private moSectionGData As Byte()
        Private moSectionHData As Byte()

        Private mbSectAChanged As Boolean = False
        Private mbSectBChanged As Boolean = False
        Private mbSectCChanged As Boolean = False
        Private mbSectDChanged As Boolean = False
        Private mbSectEChanged As Boolean = False
        Private mbSectFChanged As Boolean = False
        Private mbSectGChanged As Boolean = False
        Private mbSectHChanged As Boolean = False

        Public Property Loaded() As Boolean
            Get
                Return mbLoaded
            End Get
            Set(ByVal Value As Boolean)
                mbLoaded = Value
            End Set
        End Property

        Public Property SongId() As Integer
            Get
                Return miSongId
            End Get
            Set(ByVal Value As Integer)
                miSongId = Value
            End Set
        End Property

        Public Property ArtistSongName() As String
            Get
                Return msArtistSongName
            End Get
            Set(ByVal Value As String)
                msArtistSongName = Value
            End Set
        End Property

        Public Property SectionNames() As String
            Get
                Return msSectionNames
            End Get
            Set(ByVal Value As String)
                msSectionNames = Value
            End Set
        End Property

        Public Property Attachment() As String
            Get
                Return msAttachment
            End Get
            Set(ByVal Value As String)
                msAttachment = Value
            End Set
        End Property

        Public Property LoopSong() As Boolean
            Get
                Return mbLoopSong
            End Get
            Set(ByVal Value As Boolean)
                mbLoopSong = Value
            End Set
        End Property

        Public Property BeatsPerMinute() As Integer
            Get
                Return miBPM
            End Get
            Set(ByVal Value As Integer)
                miBPM = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter hands out the stored array itself, so changing its contents through that
        ''' reference does not set the flag; only assigning a new array does, and only while Loaded
        ''' is True.
        ''' </summary>
        Public Property SectionA() As Byte()
            Get
                SectionA = moSectionAData
            End Get
            Set(ByVal Value As Byte())
                moSectionAData = Value
                If mbLoaded Then
                    mbSectAChanged = True
                End If
            End Set
        End Property

        Public Property SectionB() As Byte()
            Get
                SectionB = moSectionBData
            End Get
            Set(ByVal Value As Byte())
                moSectionBData = Value
                If mbLoaded Then
                    mbSectBChanged = True
                End If
            End Set
        End Property

        Public Property SectionC() As Byte()
            Get
                SectionC = moSectionCData
            End Get
            Set(ByVal Value As Byte())
                moSectionCData = Value
                If mbLoaded Then
                    mbSectCChanged = True
                End If
            End Set
        End Property

        Public Property SectionD() As Byte()
            Get
                SectionD = moSectionDData
            End Get
            Set(ByVal Value As Byte())
                moSectionDData = Value
                If mbLoaded Then
                    mbSectDChanged = True
                End If
            End Set
        End Property

        Public Property SectionE() As Byte()
            Get
                SectionE = moSectionEData
            End Get
            Set(ByVal Value As Byte())
                moSectionEData = Value
                If mbLoaded Then
                    mbSectEChanged = True
                End If
            End Set
        End Property

        Public Property SectionF() As Byte()
            Get
                SectionF = moSectionFData
            End Get
            Set(ByVal Value As Byte())
                moSectionFData = Value
                If mbLoaded Then
                    mbSectFChanged = True
                End If
            End Set
        End Property

        Public Property SectionG() As Byte()
            Get
                SectionG = moSectionGData
            End Get
            Set(ByVal Value As Byte())
                moSectionGData = Value
                If mbLoaded Then
                    mbSectGChanged = True
                End If
            End Set
        End Property

        Public Property SectionH() As Byte()
            Get
                SectionH = moSectionHData
            End Get
            Set(ByVal Value As Byte())
                moSectionHData = Value
                If mbLoaded Then
                    mbSectHChanged = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' Once set, a flag stays True because no member of Song clears it, and setting Loaded back
        ''' to False stops new marking without resetting flags already raised.
        ''' </summary>
        Public ReadOnly Property SectionADataChanged() As Boolean
            Get
                Return mbSectAChanged
            End Get
        End Property

        Public ReadOnly Property SectionBDataChanged() As Boolean
            Get
                Return mbSectBChanged
            End Get
        End Property

        Public ReadOnly Property SectionCDataChanged() As Boolean
            Get
                Return mbSectCChanged
            End Get
        End Property

        Public ReadOnly Property SectionDDataChanged() As Boolean
            Get
                Return mbSectDChanged
            End Get
        End Property

        Public ReadOnly Property SectionEDataChanged() As Boolean
            Get
                Return mbSectEChanged
            End Get
        End Property

        Public ReadOnly Property SectionFDataChanged() As Boolean
            Get
                Return mbSectFChanged
            End Get
        End Property

        Public ReadOnly Property SectionGDataChanged() As Boolean
            Get
                Return mbSectGChanged
            End Get
        End Property

        Public ReadOnly Property SectionHDataChanged() As Boolean
            Get
                Return mbSectHChanged
            End Get
        End Property
    End Class

End Class
