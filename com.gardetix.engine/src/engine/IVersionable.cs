namespace com.gardetix.engine {
    /// <summary>
    /// Interface to be implemented by all technologies making
    /// use of the versioning engine.
    /// </summary>
    public interface IVersionable : IEngineObject {
        /// <returns>
        /// the technologies internal history manager.
        /// </returns>
        HistoryManager GetHistoryManager();

        /// <summary>
        /// Locks the technologies internal state.
        /// </summary>
        void Lock();

        /// <summary>
        /// Unlocks the technologies internal state.
        /// </summary>
        void Unlock();
    }
}
