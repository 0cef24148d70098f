/*
 * Wraps a DeviceInformation found by the scanner watcher and exposes its Id and Name, reading them
 * from the wrapped object on each access.
 */
using Windows.Devices.Enumeration;

namespace TypingTutor.Utils
{
    internal class ScannerItem
    {
        private DeviceInformation _deviceInformation;
        public ScannerItem(DeviceInformation deviceInformation)
        {
            _deviceInformation = deviceInformation;
        }

        public bool Matched { get; internal set; }

        public string Id
        {
            get { return _deviceInformation.Id; }
        }

        public string Name
        {
            get { return _deviceInformation.Name; }
        }
    }
}
