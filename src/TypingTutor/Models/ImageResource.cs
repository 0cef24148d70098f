// CourseEditorView names the enum ResourceTypes, KidsSection ImageResourceTypes: one enum, both names.
global using ResourceTypes = TypingTutor.Models.ImageResourceTypes;

using System.IO;

namespace TypingTutor.Models
{
    /// <summary>
    /// System images ship with the program and cannot be deleted; user images are added by the
    /// course designer.
    /// </summary>
    public enum ImageResourceTypes
    {
        System,
        User
    }

    /// <summary>
    /// An image that lessons name by file name (with its extension).
    /// </summary>
    public class ImageResource
    {
        public ImageResource(string path, ImageResourceTypes type)
        {
            ImagePath = path;
            ImageName = Path.GetFileName(path);
            ResourceType = type;
        }

        public string ImageName { get; set; }
        public string ImagePath { get; set; }
        public ImageResourceTypes ResourceType { get; set; }

        public override string ToString()
        {
            return ImageName;
        }
    }
}
