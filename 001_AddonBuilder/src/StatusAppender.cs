using System;
using System.Windows.Controls;
using log4net.Appender;
using log4net.Core;

namespace AddonBuilder
{
    public class StatusAppender : AppenderSkeleton
    {
        #region Public Properties

        public Label Status { get; set; }

        #endregion

        #region Constructors and Destructors

        /// <summary>
        /// Initializes a new instance of the <see cref="StatusAppender"/> class.
        /// </summary>
        public StatusAppender()
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="StatusAppender"/> class.
        /// </summary>
        /// <param name="status">The status.</param>
        public StatusAppender(Label status)
        {
            this.Status = status;
        }

        #endregion

        #region Methods

        /// <summary>
        /// Called by log4net when appending log.
        /// </summary>
        /// <param name="log">Log to append.</param>
        protected override void Append(LoggingEvent log)
        {
            if (this.Status != null)
            {
                // log4net can append from any thread, so the label is updated through its
                // dispatcher; BeginInvoke avoids blocking the logging thread.
                this.Status.Dispatcher.BeginInvoke(
                    new Action(() => this.Status.Content = log.RenderedMessage));
            }
        }

        #endregion
    }
}
