''' <summary>
''' Objets du scope dans le drive (plage 0x58xx), en texte hexadécimal comme ReadDriveParameter les attend.
''' Déjà lus en dur dans FrmOscillo.Devices.vb : 5804:04 facteur d'échantillonnage (Int16), 5805:00 prétrigger (Int32),
''' 5822:02 type (Int16), 5822:03 niveau (Int32), 5822:04-07 masques (U16), 5829:00 état du trigger (U16 :
''' 0 acquisition finie ou arrêtée, 1 remplissage du prétrigger, 2 attente du trigger, 3 remplissage après trigger).
''' </summary>
Module ScopeObjects

    'Commande de l'acquisition, U8 rw : 1 = armer et démarrer, 0 = arrêter
    Public Const ScopeControlIndex As String = "5800"
    Public Const ScopeControlSubIndex As String = "00"

    'Caractéristiques du scope du drive, lues à la connexion
    Public Const ScopeInfosIndex As String = "5801"
    Public Const ScopeMinimumSamplingTimeSubIndex As String = "01"   'U32 ro, période minimale en ns (TimeBase est en µs)
    Public Const ScopeBufferLenSubIndex As String = "02"             'U16 ro, échantillons par voie
    Public Const ScopeMultiAxisSubIndex As String = "03"             'U8 ro, 1 = drive multi-axes

    'Signal sur la voie n (1 à 4) du scope, U32 rw : index << 16 Or sous-index << 8 Or longueur en bits (0 = voie libre)
    Public Const ScopeMappingIndex As String = "5802"

    'Tampon de la voie n (1 à 4), OctetString ro : BufferLen échantillons de 4 octets little-endian, décodés selon le type du signal
    Public Const ScopeBufferIndex As String = "5803"

    'Source du trigger, U16 rw : voie du scope 1 à 4 (DriveChannelTrigNbr)
    Public Const ScopeTriggerSourceIndex As String = "5822"
    Public Const ScopeTriggerSourceSubIndex As String = "01"

    Public Const ScopeChannelsPerDrive As Integer = 4

End Module
