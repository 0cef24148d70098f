/*
 * Finds image scanners attached to the machine and runs scans into the app's temp folder,
 * reporting results through events. Start launches a device watcher that adds each newly seen
 * scanner to Scanners and raises ScansLoadCompleted when the initial enumeration ends. Scan takes
 * one of those scanner Ids and forwards progress through ScansProgress. It ends by raising
 * ScanCompleted with the scanned file paths, ScanCancelled after CancelScan, or ScanFailed with an
 * exception message. Only the latest scan's cancellation source is kept, so CancelScan acts on
 * that scan.
 */
using Windows.Devices.Enumeration;
using Windows.Devices.Scanners;
using Windows.Storage;
using System.Threading;
using System.Threading.Tasks;
using System.IO;
using System.Collections.Generic;
using System;

namespace TypingTutor.Utils
{
    internal class ScanUtils
    {
        private DeviceWatcher scannerWatcher;
        private CancellationTokenSource _cancellationToken = null;

        public event EventHandler<EventArgs> ScansLoadCompleted;
        public event EventHandler<List<string>> ScanCompleted;
        public event EventHandler<uint> ScansProgress;
        public event EventHandler<EventArgs> ScanCancelled;
        public event EventHandler<string> ScanFailed;
        public List<ScannerItem> Scanners { get; set; } = new();

        /// <summary>
        /// Start
        /// </summary>
        public void Start()
        {
            // Start has to run before Scanners fills. Nothing here stops the watcher, so it can
            // keep adding scanners after enumeration completes.
            scannerWatcher = DeviceInformation.CreateWatcher(DeviceClass.ImageScanner);
            scannerWatcher.Added += OnScannerAdded;
            scannerWatcher.Removed += OnScannerRemoved;
            scannerWatcher.EnumerationCompleted += OnScannerEnumerationComplete;
            scannerWatcher.Start();
        }

        public ScannerItem SelectedScannerItem { get; set; }

        #region Scanner watcher

        /// <summary>
        /// OnScannerAdded
        /// </summary>
        private void OnScannerAdded(DeviceWatcher sender, DeviceInformation deviceInfo)
        {
            // A scanner whose Id is already listed is skipped. It is listed before the handler
            // returns, so the list is complete when EnumerationCompleted fires.
            if (!IsScaneerExists(deviceInfo.Id))
                AppendToList(deviceInfo);
        }

        /// <summary>
        /// OnScannerRemoved
        /// </summary>
        private void OnScannerRemoved(DeviceWatcher sender, DeviceInformationUpdate args)
        { }

        /// <summary>
        /// OnScannerEnumerationComplete
        /// </summary>
        private void OnScannerEnumerationComplete(DeviceWatcher sender, object args)
        {
            // Carries no data, so handlers read Scanners themselves.
            ScansLoadCompleted?.Invoke(this, new EventArgs());
        }

        /// <summary>
        /// AppendToList
        /// </summary>
        private void AppendToList(DeviceInformation deviceInfo)
        {
            Scanners.Add(new ScannerItem(deviceInfo));
        }

        /// <summary>
        /// IsScaneerExists
        /// </summary>
        private bool IsScaneerExists(string id)
        {
            // Linear search by device Id that returns true on the first match.
            foreach (var item in Scanners)
            {
                if (item.Id == id)
                    return true;
            }
            return false;
        }

        #endregion

        #region Scan

        /// <summary>
        /// Scan
        /// </summary>
        public async void Scan(string id)
        {
            // Because Scan is async void, callers cannot await it or catch its errors. Every
            // outcome, including failures before scanning starts, reaches them only through the
            // events.
            try
            {
                var scanner = await ImageScanner.FromIdAsync(id);
                var tempPath = FileUtils.GetTempPath();
                var targetFolder = await StorageFolder.GetFolderFromPathAsync(tempPath);

                // Progress<T> posts each value to the synchronization context that is current
                // here, if there is one, so ScansProgress handlers run there.
                Progress<uint> progressCallback = new((progressInfo) =>
                {
                    ScansProgress?.Invoke(this, progressInfo);
                });

                // A new source replaces the previous one on every Scan, so CancelScan targets the
                // latest scan.
                _cancellationToken = new CancellationTokenSource();
                _cancellationToken.Token.ThrowIfCancellationRequested();

                try
                {
                    // The Default source leaves the choice of input to the scanner. AsTask ties
                    // the operation to the token and the progress callback, and cancellation
                    // surfaces as OperationCanceledException.
                    var scanResult = await scanner.ScanFilesToFolderAsync(ImageScannerScanSource.Default, targetFolder)
                    .AsTask(_cancellationToken.Token, progressCallback);
                    var fileList = new List<string>();
                    // Paths are rebuilt from tempPath and each file's name, in ScannedFiles order,
                    // because the files were written into targetFolder.
                    foreach (var file in scanResult.ScannedFiles)
                        fileList.Add(Path.Combine(tempPath, file.Name));
                    ScanCompleted?.Invoke(this, fileList);
                }
                catch (OperationCanceledException)
                {
                    ScanCancelled?.Invoke(this, new EventArgs());
                }

                scanner = null;
                tempPath = null;
            }
            catch (Exception exp)
            {
                // Also catches errors outside the inner block, such as those from resolving the
                // scanner or the temp folder, and exceptions thrown by ScanCompleted handlers.
                ScanFailed?.Invoke(this, exp.Message);
            }
        }

        public void CancelScan()
        {
            // Does nothing before the first Scan. After that, it cancels the source of the most
            // recent scan.
            if (_cancellationToken != null)
            {
                _cancellationToken.Cancel();
            }
        }

        #endregion
    }
}
