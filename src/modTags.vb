''' <summary>
''' Defines the string keys used to tag settings. Each key joins one shared prefix to an upper-case
''' setting name, so all keys sit in one recognisable namespace. The module also holds the product
''' name, the version and a line-feed separator.
''' </summary>
Module modTags

 

    ''' <summary>
    ''' A single line-feed character.
    ''' </summary>
    Friend Const ccTagSeparator As String = vbLf
    ''' <summary>
    ''' Every key below starts with this prefix, including its trailing space. Changing the prefix
    ''' changes every key, so data written under the old keys would no longer match.
    ''' </summary>
    Friend Const ccTagPrefix As String = "VALNERIO COUNTERPOINT "
    Friend Const ccProductName As String = "CounterPoint"
    Friend Const ccVersion As String = "2"
    Friend Const ccTagProductName As String = ccTagPrefix & "PRODUCTNAME"
    Friend Const ccTagProductCode As String = ccTagPrefix & "PRODUCTCODE"
    Friend Const ccTagVersion As String = ccTagPrefix & "VERSION"
    Friend Const ccTagLicensedSave As String = ccTagPrefix & "LICENSEDSAVE"
    Friend Const ccTagEvaluationShape As String = ccTagPrefix & "EVALUATIONSHAPE"
    Friend Const ccCounterMinimumValue As String = ccTagPrefix & "COUNTERMINIMUMVALUE"
    Friend Const ccCounterMaximumValue As String = ccTagPrefix & "COUNTERMAXIMUMVALUE"
    Friend Const ccResetCounterWhenSlideShowStarts As String = ccTagPrefix & "RESETCOUNTERWHENSLIDESHOWSTARTS"
    Friend Const ccSaveToDatabase As String = ccTagPrefix & "SAVETODATABASE"
    Friend Const ccDatabase As String = ccTagPrefix & "DATABASE"
    Friend Const ccHideCounterSlidesAfterIdleTime As String = ccTagPrefix & "HIDECOUNTERSLIDESAFTERIDLETIME"
    Friend Const ccHideCounterSlidesAfter As String = ccTagPrefix & "HIDECOUNTERSLIDESAFTER"
    Friend Const ccOnUpdateJumpToFirstCounterSlide As String = ccTagPrefix & "ONUPDATEJUMPTOFIRSTCOUNTERSLIDE"
    Friend Const ccPlayAudio As String = ccTagPrefix & "PLAYAUDIO"
    Friend Const ccPlayNotificationSound As String = ccTagPrefix & "PLAYNOTIFICATIONSOUND"
    Friend Const ccNotificationSound As String = ccTagPrefix & "NOTIFICATIONSOUND"
    Friend Const ccPlayNumberNotification As String = ccTagPrefix & "PLAYNUMBERNOTIFICATION"
    ''' <summary>
    ''' The key text leaves out the PLAY word that appears in the constant's name.
    ''' </summary>
    Friend Const ccPlayNumberNotificationFolder As String = ccTagPrefix & "NUMBERNOTIFICATIONFOLDER"
    ''' <summary>
    ''' Keys match by their exact text, so the spelling inside this key and the next must stay as it
    ''' is.
    ''' </summary>
    Friend Const ccUseAnnouncementDelay As String = ccTagPrefix & "USEANNOUCENEMENTDELAY"
    Friend Const ccAnnouncementDelay As String = ccTagPrefix & "ANNOUCENEMENTDELAY"
    ''' <summary>
    ''' This has no As clause, so its type comes from the concatenated string value.
    ''' </summary>
    Friend Const ccShapeCounterPointEnabled = ccTagPrefix & "SHAPECOUNTERPOINTENABLED"

 
End Module
