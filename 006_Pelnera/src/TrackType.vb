''' <summary>
''' What a track window plays back: the positions of a period, or the oil data of a period
''' (FrmTrack keeps it in trackTypeValue).
''' </summary>
Public Enum TrackType
    Track = 0
    OilTrack = 1
End Enum
