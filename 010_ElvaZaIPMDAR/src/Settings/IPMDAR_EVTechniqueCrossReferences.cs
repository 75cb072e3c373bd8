using System.Collections.Generic;
using ElvaZa.IPMDAR.Enums;
using CyraVik.Common.TextServices;
using System.Collections.ObjectModel;
using Newtonsoft.Json;


namespace ElvaZa.IPMDAR.Settings
{
    /// <summary>
    /// Class IPMDAR_EVTechniqueCrossReferences.
    /// Implements the <see cref="IPMDAR_CrossReferencesBase{T}" />
    /// </summary>
    /// <seealso cref="IPMDAR_CrossReferencesBase{T}" />
    public class IPMDAR_EVTechniqueCrossReferences :IPMDAR_CrossReferencesBase < EarnedValueTechnique? >
    {
        /// <summary>
        /// The apportioned effort earned value technique value set
        /// </summary>
        private ObservableCollection<string> apportionedEffort = new ObservableCollection<string>();
        /// <summary>
        /// The level of effort earned value technique value set
        /// </summary>
        private ObservableCollection<string> levelOfEffort = new ObservableCollection<string>();
        /// <summary>
        /// The milestone earned value technique value set
        /// </summary>
        private ObservableCollection<string> milestone = new ObservableCollection<string>();
        /// <summary>
        /// The fixed0-100 earned value technique value set
        /// </summary>
        private ObservableCollection<string> fixed0_100= new ObservableCollection<string>();
        /// <summary>
        /// The fixed100-0 earned value technique value set
        /// </summary>
        private ObservableCollection <string> fixed100_0 = new ObservableCollection<string>();
        /// <summary>
        /// The fixed x/y earned value technique value set
        /// </summary>
        private ObservableCollection <string> fixedX_Y = new ObservableCollection<string>();
        /// <summary>
        /// The percent complete earned value technique value set
        /// </summary>
        private ObservableCollection <string> percentComplete = new ObservableCollection<string>();
        /// <summary>
        /// The standards earned value technique value set
        /// </summary>
        private ObservableCollection <string> standards = new ObservableCollection<string>();
        /// <summary>
        /// The units earned value technique value set
        /// </summary>
        private ObservableCollection <string> units = new ObservableCollection<string>();
        /// <summary>
        /// The other discrete earned value technique value set
        /// </summary>
        private ObservableCollection <string> otherDiscrete = new ObservableCollection<string>();

        
        /// <summary>
        /// Gets or sets the apportioned effort.
        /// </summary>
        /// <value>The apportioned effort.</value>
        [EnumCrossReference(0)]
        public ObservableCollection<string> ApportionedEffort
        {
            // Each list holds the custom field values that map to one earned-value technique. The
            // attribute numbers run from 0 to 9 in the order the lists are added in
            // GetPossibilitiesDictionary.
            get => apportionedEffort;
            set => SetProperty(ref apportionedEffort, value);
        }
        /// <summary>
        /// Gets or sets the level of effort.
        /// </summary>
        /// <value>The level of effort.</value>
        [EnumCrossReference(1)]
        public ObservableCollection<string> LevelOfEffort
        {
            get => levelOfEffort;
            set => SetProperty(ref levelOfEffort, value);
        }
        /// <summary>
        /// Gets or sets the milestone.
        /// </summary>
        /// <value>The milestone.</value>
        [EnumCrossReference(2)]
        public ObservableCollection<string> Milestone
        {
            get => milestone;
            set => SetProperty(ref milestone, value);
        }
        /// <summary>
        /// Gets or sets the fixed0_100.
        /// </summary>
        /// <value>The fixed0_100.</value>
        [EnumCrossReference(3)]
        public ObservableCollection<string> Fixed0_100
        {
            get => fixed0_100;
            set => SetProperty(ref fixed0_100, value);
        }
        /// <summary>
        /// Gets or sets the fixed100_0.
        /// </summary>
        /// <value>The fixed100_0.</value>
        [EnumCrossReference(4)]
        public ObservableCollection<string> Fixed100_0
        {
            get => fixed100_0;
            set => SetProperty(ref fixed100_0, value);
        }
        /// <summary>
        /// Gets or sets the fixed x/y.
        /// </summary>
        /// <value>The fixed x/y.</value>
        [EnumCrossReference(5)]
        public ObservableCollection<string> FixedX_Y
        {
            get => fixedX_Y;
            set => SetProperty(ref fixedX_Y, value);
        }
        /// <summary>
        /// Gets or sets the percent complete.
        /// </summary>
        /// <value>The percent complete.</value>
        [EnumCrossReference(6)]
        public ObservableCollection<string> PercentComplete
        {
            get => percentComplete;
            set => SetProperty(ref percentComplete, value);
        }

        

        /// <summary>
        /// Gets or sets the standards.
        /// </summary>
        /// <value>The standards.</value>
        [EnumCrossReference(7)]
        public ObservableCollection<string> Standards
        {
            get => standards;
            set => SetProperty(ref standards, value);
        }
        /// <summary>
        /// Gets or sets the units.
        /// </summary>
        /// <value>The units.</value>
        [EnumCrossReference(8)]
        public ObservableCollection<string> Units
        {
            get => units;
            set => SetProperty(ref units, value);
        }
        /// <summary>
        /// Gets or sets the other discrete.
        /// </summary>
        /// <value>The other discrete.</value>
        [EnumCrossReference(9)]
        public ObservableCollection<string> OtherDiscrete
        {
            get => otherDiscrete;
            set => SetProperty(ref otherDiscrete, value);
        }

        

        /// <inheritdoc />
        /// <summary>
        /// Gets the possibilities dictionary for earned value technique matching enum types.
        /// Implements the abstract <see cref="IPMDAR_CrossReferencesBase{T}" /> class for the <see cref="EarnedValueTechnique" /> enum type.
        /// </summary>
        /// <returns>Dictionary&lt;System.String, T&gt;.</returns>
        protected override Dictionary<string, EarnedValueTechnique?> GetPossibilitiesDictionary()
        {
            // Every string across all ten lists becomes a key. A duplicate string, even one shared
            // by two techniques, makes Add throw ArgumentException. Each value may therefore
            // belong to only one technique.
            var ret = new Dictionary<string, EarnedValueTechnique?>();
            foreach (var ae in ApportionedEffort)
                ret.Add(ae, EarnedValueTechnique.APPORTIONED_EFFORT);
            foreach (var le in LevelOfEffort)
                ret.Add(le, EarnedValueTechnique.LEVEL_OF_EFFORT);
            foreach(var ms in Milestone)
                ret.Add(ms, EarnedValueTechnique.MILESTONE);
            // Fixed0_100 and Fixed100_0 are separate techniques. A value listed in both would
            // collide as a duplicate key.
            foreach(var f0100 in Fixed0_100)
                ret.Add(f0100, EarnedValueTechnique.FIXED_0_100);
            foreach(var f1000 in Fixed100_0)
                ret.Add(f1000, EarnedValueTechnique.FIXED_100_0);
            // This loop reads the backing field directly instead of the property. Both refer to
            // the same collection unless a subclass changes the property.
            foreach(var fxy in fixedX_Y)
                ret.Add(fxy, EarnedValueTechnique.FIXED_X_Y);
            foreach (var pc in PercentComplete)
                ret.Add(pc, EarnedValueTechnique.PERCENT_COMPLETE);
            foreach(var s in Standards)
                ret.Add(s, EarnedValueTechnique.STANDARDS);
            foreach(var un in Units)
                ret.Add(un, EarnedValueTechnique.UNITS);
            // OtherDiscrete is added last, so a Contains, StartsWith or EndsWith search reaches
            // its keys only after the keys added before it in the dictionary's enumeration order.
            foreach(var od in OtherDiscrete)
                ret.Add(od, EarnedValueTechnique.OTHER_DISCRETE);
            return ret;
        }
    }
}
