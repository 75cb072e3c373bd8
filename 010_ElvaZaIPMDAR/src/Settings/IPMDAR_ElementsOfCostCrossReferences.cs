using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel.DataAnnotations;
using Newtonsoft.Json;
using CyraVik.Common.TextServices;
using ElvaZa.IPMDAR.Enums;


namespace ElvaZa.IPMDAR.Settings
{
    /// <summary>
    /// Class IPMDAR_ElementsOfCostCrossReferences.
    /// Implements the <see cref="IPMDAR_CrossReferencesBase{T}" />
    /// </summary>
    /// <seealso cref="IPMDAR_CrossReferencesBase{T}" />
    public class IPMDAR_ElementsOfCostCrossReferences : IPMDAR_CrossReferencesBase<ElementOfCost?>
    {
        /// <summary>
        /// The labor cost category set
        /// </summary>
        private ObservableCollection<string> labor = new ObservableCollection<string>();
        /// <summary>
        /// The material cost category set
        /// </summary>
        private ObservableCollection<string> material = new ObservableCollection<string>();
        /// <summary>
        /// The other direct cost category set
        /// </summary>
        private ObservableCollection<string> otherDirectCosts = new ObservableCollection<string>();
        /// <summary>
        /// The subcontract cost category set
        /// </summary>
        private ObservableCollection<string> subcontract = new ObservableCollection<string>();


       
        /// <summary>
        /// Gets or sets the labor cost category set.
        /// </summary>
        /// <value>The labor.</value>
        [EnumCrossReference(0)]
        public ObservableCollection<string> Labor
        {
            // Each list holds the custom field values that map to one cost element. The attribute
            // number is that element's position, counted from Labor at 0.
            get => labor;
            set => SetProperty(ref labor, value);
        }

        /// <summary>
        /// Gets or sets the material cost category set.
        /// </summary>
        /// <value>The material.</value>
        [EnumCrossReference(1)]
        public ObservableCollection<string> Material
        {
            get => material;
            set => SetProperty(ref material, value);
        }

        /// <summary>
        /// Gets or sets the other direct cost category set.
        /// </summary>
        /// <value>The other direct costs.</value>
        [EnumCrossReference(2)]
        public ObservableCollection<string> OtherDirectCosts
        {
            get => otherDirectCosts;
            set => SetProperty(ref otherDirectCosts, value);
        }

        /// <summary>
        /// Gets or sets the subcontract cost category set.
        /// </summary>
        /// <value>The subcontract.</value>
        [EnumCrossReference(3)]
        public ObservableCollection<string> Subcontract
        {
            get => subcontract;
            set => SetProperty(ref subcontract, value);
        }

        /// <inheritdoc />
        /// <summary>
        /// Gets the possibilities dictionary for element of cost custom field matching enum types.
        /// Implements the abstract <see cref="IPMDAR_CrossReferencesBase{T}" /> class for the <see cref="ElementOfCost" /> enum type.
        /// </summary>
        /// <returns>Dictionary&lt;System.String, T&gt;.</returns>
        protected override Dictionary<string, ElementOfCost?> GetPossibilitiesDictionary()
        {
            // Every string in every list becomes a dictionary key. A string that appears twice,
            // within one list or across two lists, makes Add throw ArgumentException. No list may
            // share a string with another.
            var ret = new Dictionary<string, ElementOfCost?>();
            // The lists are added in the order Labor, Material, OtherDirectCosts, Subcontract.
            // This order matches the EnumCrossReference numbers 0 to 3.
            foreach (var lc in Labor)
                ret.Add(lc, ElementOfCost.LABOR);

            foreach (var mtcl in Material)
                ret.Add(mtcl, ElementOfCost.MATERIAL);

            foreach (var odcts in OtherDirectCosts)
                ret.Add(odcts, ElementOfCost.OTHER_DIRECT_COSTS);

            foreach (var stcl in Subcontract)
                ret.Add(stcl, ElementOfCost.SUBCONTRACT);

            return ret;
        }
    }
}
