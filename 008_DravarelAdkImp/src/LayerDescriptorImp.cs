/*
 * Read-only description of a linked layer: its link number, name, path, UTC creation and
 * last-write times, and length. Each value is exposed through a get-only property over a private
 * field.
 */
using System;
using System.IO;

namespace Dravarel.AdkImp
{
    partial class LayerDescriptorImp : Dravarel.Adk.LayerDescriptor
    {
        private int m_linkNumber;
        private string m_name;
        private Dravarel.Adk.Path m_path;
        /// <summary>
        /// Both timestamps are kept in UTC; convert them when showing local time.
        /// </summary>
        private DateTime m_creationTimeUtc;
        private DateTime m_lastWriteTimeUtc;
        /// <summary>
        /// Held as a long, so values above Int32.MaxValue fit.
        /// </summary>
        private long m_length;

        public override int LinkNumber
        {
            get { return this.m_linkNumber; }
        }
        public override string Name
        {
            get { return this.m_name; }
        }
        public override Dravarel.Adk.Path Path
        {
            get { return this.m_path; }
        }
        public override DateTime CreationTimeUtc
        {
            get { return this.m_creationTimeUtc; }
        }
        public override DateTime LastWriteTimeUtc
        {
            get { return this.m_lastWriteTimeUtc; }
        }
        public override long Length
        {
            get { return this.m_length; }
        }
    }
}
