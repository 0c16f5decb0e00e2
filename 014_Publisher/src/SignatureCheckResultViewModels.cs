/*
 * Models the outcomes of a mod signature check as view models that a view can bind to. The empty
 * interface only tags result types. The second interface marks outcomes that block publishing and
 * supplies their message. Only the corrupted-signatures result carries data: a list of file names.
 */
using System.Collections.ObjectModel;
using System.Linq;

using SharedResources.Mvvm;
using SharedResources.Constants;

using Commands = SharedResources.Commands;

namespace Publisher
{
    public interface ISignatureCheckResultViewModel
    {
    }

    public interface IUnpublishable
    {
        string Message { get; }
    }

    public class AllPbosSigned : ViewModel, ISignatureCheckResultViewModel {}

    public class MissingSignatures : ViewModel, ISignatureCheckResultViewModel {}

    public class NoSignatures : ViewModel, ISignatureCheckResultViewModel { }

    public class InvalidMod : ViewModel, ISignatureCheckResultViewModel { }

    public class EmptyMod : ViewModel, ISignatureCheckResultViewModel { }

    public class CorruptedSignatures : ViewModel, ISignatureCheckResultViewModel, IUnpublishable
    {
        public ObservableCollection<string> CorruptedSignatureFiles { get; private set; }

        private bool _showCorrupted;
        public bool ShowCorrupted
        {
            get { return _showCorrupted; }
            set { SetValue(ref _showCorrupted, value, "ShowCorrupted"); }
        }

        public CorruptedSignatures()
        {
            CorruptedSignatureFiles = new ObservableCollection<string>();
            // The flag tracks the count on every change. For example, adding the first name sets
            // it true and Clear sets it false. It starts false because the handler has not yet run
            // on the empty list.
            CorruptedSignatureFiles.CollectionChanged += (sender, args) => 
                ShowCorrupted = CorruptedSignatureFiles.Count() > 0;

            Message = "One or more signatures is corrupted.";
        }

        public string Message { get; private set; }
    }
}
