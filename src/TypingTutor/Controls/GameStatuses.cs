namespace TypingTutor.Controls
{
    /// <summary>
    /// State of a game, also carried by GameEventArgs to the games view.
    /// </summary>
    public enum GameStatuses
    {
        Start,
        Pause,
        Stop,
        ReStart,
        Score,
        Clear,
        Won,
        Lost,
        Finished
    }
}
