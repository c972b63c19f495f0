/*
 * Holds report content as a three-level tree: SectionedData owns titled sections, each section
 * owns titled blocks, and each block owns a list of MessageAndData entries that pair a message
 * with a DataTable. Each constructor copies its array into a new list, so later changes to the
 * passed array do not show, though the lists themselves can still be changed through Add or
 * Remove.
 */
using System.Data;
using System.Linq;
using System.Collections.Generic;

namespace CALNEVIO.FeedbackReports
{
    public class SectionedData
    {
        public List<SectionedData.Section> Sections { get; private set; }

        public SectionedData(SectionedData.Section[] sections_)
        {
            this.Sections = sections_.ToList();
        }

        public class Section
        {
            public string SectionTitle { get; private set; }
            public List<SectionedData.Section.Block> Blocks { get; private set; }

            public Section(string sectionTitle_, SectionedData.Section.Block[] blocks_)
            {
                this.SectionTitle = sectionTitle_;
                this.Blocks = blocks_.ToList();
            }

            public class Block
            {
                public string BlockTitle { get; private set; }
                public List<MessageAndData> Data { get; private set; }

                public Block(string blockTitle_, MessageAndData[] data_)
                {
                    this.BlockTitle = blockTitle_;
                    this.Data = data_.ToList();
                }
            }
        }

    }

    public class MessageAndData
    {
        public string Message { get; private set; }
        public string FieldName { get; private set; }
        public DataTable Data { get; private set; }
        public bool IncludePercentages { get; private set; }

        /// <summary>
        /// The DataTable is stored by reference, not copied. An omitted field name becomes an empty
        /// string, and percentages default to on.
        /// </summary>
        public MessageAndData(string message_, DataTable data_, string fieldName_ = "", bool includePercentages_ = true)
        {
            this.Message = message_;
            this.FieldName = fieldName_;
            this.Data = data_;
            this.IncludePercentages = includePercentages_;
        }
    }
}
