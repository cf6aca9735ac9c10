/*
 * Holds the description of one manufacturer parameter: PID text, data length, data type, command
 * class, unit, prefix, valid range, default and a label. Dispositivo creates blank instances
 * through addParameters and fills them through its indexed setters; values are stored exactly as
 * given, with no range or consistency checks.
 */
using System;

namespace DMX_
{
    class Parameters
    {
        /// <summary>
        /// Kept as text, not a number; empty until setPID is called.
        /// </summary>
        private String pid = "";
        private int pdlSize;
        /// <summary>
        /// A code that Functions.dataType turns into display text.
        /// </summary>
        private int dataType;
        private int commandClass;
        /// <summary>
        /// A code that Functions.unitOfMeasure turns into display text.
        /// </summary>
        private int unit;
        private int prefix;
        private int minValidValue;
        private int maxValidValue;
        private int defaultValue;
        private String description = "";

        /// <summary>
        /// Ints start at 0 and strings start empty, so a fresh record reads as all zeros with no
        /// PID or description.
        /// </summary>
        public Parameters()
        { }

        public String getPID()
        {
            return this.pid;
        }

        public void setPID(String pid)
        {
            this.pid = pid;
        }

        public int getPDLSize()
        {
            return this.pdlSize;
        }

        public void setPDLSize(int pdlSize)
        {
            this.pdlSize = pdlSize;
        }

        public int getDataType()
        {
            return this.dataType;
        }

        public void setDataType(int dataType)
        {
            this.dataType = dataType;
        }

        public int getCommandClass()
        {
            return this.commandClass;
        }

        public void setCommandClass(int commandClass)
        {
            this.commandClass = commandClass;
        }

        public int getUnit()
        {
            return this.unit;
        }

        public void setUnit(int unit)
        {
            this.unit = unit;
        }

        public int getPrefix()
        {
            return this.prefix;
        }

        public void setPrefix(int prefix)
        {
            this.prefix = prefix;
        }

        public int getMinValidValue()
        {
            return this.minValidValue;
        }

        public void setMinValidValue(int minValidValue)
        {
            this.minValidValue = minValidValue;
        }

        public int getMaxValidValue()
        {
            return this.maxValidValue;
        }

        public void setMaxValidValue(int maxValidValue)
        {
            this.maxValidValue = maxValidValue;
        }

        public int getDefaultValue()
        {
            return this.defaultValue;
        }

        public void setDefaultValue(int defaultValue)
        {
            this.defaultValue = defaultValue;
        }

        public String getDescription()
        {
            return this.description;
        }

        public void setDescription(String description)
        {
            this.description = description;
        }
    }
}
