using SyraVik.Workshop.Units;

namespace SyraVik.Workshop.Sending
{
    public partial class SendController
    {
        /// <summary>
        /// An edited message may now be due at another time, so it is filed again under its
        /// DateTime.
        /// </summary>
        private void RepositoryOnEdited(SendMessage obj)
        {
            foreach (var messages in _sendMessagesDictionary.Values)
                messages.Remove(obj);

            RepositoryOnAdded(obj);
        }
    }
}
