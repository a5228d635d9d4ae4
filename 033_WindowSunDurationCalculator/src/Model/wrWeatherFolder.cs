/*
 * Builds a tree item for a GALDAVIA weather folder by walking the folder eagerly at construction.
 * All its weather years are added first, then one nested item for each child folder, and each
 * nested item walks its own contents the same way. The same cancellation source is passed down and
 * checked before each item, so a cancel request stops the whole walk with an
 * OperationCanceledException.
 */
using System.Collections.ObjectModel;

namespace WindowSunDurationCalculator.Model
{
    class wrWeatherFolder : ITWDTreeItem
    {
        private GALDAVIA.WeatherFolder _folder;

        public string Name { get; set; }
        public ObservableCollection<ITWDTreeItem> Items { get;  private set; }

        public wrWeatherFolder(GALDAVIA.WeatherFolder folder, System.Threading.CancellationTokenSource cancellationToken)
        {
            Items = new ObservableCollection<ITWDTreeItem>();
            _folder = folder;
            Name = _folder.name;
            getChildren(folder, cancellationToken);
        }

        private void getChildren(GALDAVIA.WeatherFolder folder, System.Threading.CancellationTokenSource cancellationToken)
        {
            // The native collections are indexed from 1 and read until a call returns null, so an
            // empty folder adds no items.
            int i = 1;
            GALDAVIA.WeatherYear curYear = null;
            GALDAVIA.WeatherFolder curFolder = null;
            while ((curYear = folder.weatherYears(i++)) != null)
            {
                if (cancellationToken.IsCancellationRequested) cancellationToken.Token.ThrowIfCancellationRequested();
                Items.Add(new rWeatherYear(curYear));
            }

            i = 1;
            while ((curFolder = folder.childFolders(i++)) != null)
            {
                if (cancellationToken.IsCancellationRequested) cancellationToken.Token.ThrowIfCancellationRequested();
                Items.Add(new wrWeatherFolder(curFolder, cancellationToken));
            }
        }
    }
}
