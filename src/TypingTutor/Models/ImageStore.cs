using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using TypingTutor.Utils;

namespace TypingTutor.Models
{
    /// <summary>
    /// An app-wide image store: the system images under the program's Resources/Images/&lt;folder&gt;,
    /// then the user images under the same path in the app-data folder. ImagesDictionary is keyed
    /// by the upper-cased file name, so names differing only in case are one image.
    /// </summary>
    public class ImageStore
    {
        private static readonly string[] filters = { "*.png", "*.jpg", "*.jpeg" };
        private readonly string _userPath;

        protected ImageStore(string folder)
        {
            _userPath = Path.Combine(FileUtils.GetAppDataPath(), "Resources", "Images", folder);
            Load(Path.Combine(FileUtils.GetAppPath(), "Resources", "Images", folder), ImageResourceTypes.System);
            Load(_userPath, ImageResourceTypes.User);
        }

        public ObservableCollection<ImageResource> ImageResources { get; } = new();

        public Dictionary<string, ImageResource> ImagesDictionary { get; } = new();

        /// <summary>
        /// Copies the file into the user store; the caller has checked that its name is free.
        /// </summary>
        public void AddImageResource(string filePath)
        {
            var path = Path.Combine(_userPath, Path.GetFileName(filePath));
            FileUtils.CopyFile(filePath, path);
            Add(new ImageResource(path, ImageResourceTypes.User));
        }

        public void DeleteImageResource(ImageResource item)
        {
            FileUtils.DeleteFile(item.ImagePath);
            ImageResources.Remove(item);
            ImagesDictionary.Remove(item.ImageName.ToUpper());
        }

        private void Load(string path, ImageResourceTypes type)
        {
            if (!Directory.Exists(path))
                return;
            foreach (var filter in filters)
            {
                foreach (var file in Directory.GetFiles(path, filter))
                {
                    if (!ImagesDictionary.ContainsKey(Path.GetFileName(file).ToUpper()))
                        Add(new ImageResource(file, type));
                }
            }
        }

        private void Add(ImageResource resource)
        {
            ImageResources.Add(resource);
            ImagesDictionary[resource.ImageName.ToUpper()] = resource;
        }
    }

    /// <summary>
    /// The images that lesson texts link with &lt;IMG_LINK:name&gt;.
    /// </summary>
    public class LessonResources : ImageStore
    {
        public LessonResources() : base("Lessons")
        {
        }
    }

    /// <summary>
    /// The pictures of the kids' chapters.
    /// </summary>
    public class KidsResources : ImageStore
    {
        public KidsResources() : base("Kids")
        {
        }
    }
}
