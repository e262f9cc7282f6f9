''' <summary>
''' Log types for tracking notifications that are sent from the server
''' </summary>
''' <remarks>
''' There are several custom types here but just from an extensibility perspective
''' It makes sense to me. If logging is needed for other events outside of the ones I am
''' anticipating at this time they can always be added later down the road and if they do
''' need to be added it just makes more sense to me to autocreate a notification log type
''' rather than having to create a whole other class in Communications for just one odd
''' type of notification
''' </remarks>
Public Enum NotificationLogType
    Received
    Registered
    Errored
    ConnectionClosed
    ''' <summary>
    ''' Formats the message last passed to LogEvent(String, ...) with its arguments.
    ''' </summary>
    [Custom]
    ''' <summary>
    ''' getMessage has no case for this type, so it logs the generic unknown-event text.
    ''' </summary>
    Callback
End Enum
