using System.ComponentModel;

namespace TypingTutor.Models
{
    /// <summary>
    /// Base of every course section: change notification for its lesson list.
    /// </summary>
    public class BaseSection : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(string name)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(name));
        }
    }
}
