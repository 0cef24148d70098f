/*
 * Names two kinds, System and User, and holds nothing else.
 */
namespace TypingTutor.Utils
{
    public enum UserTypes
    {
        System,
        User
    }
}
