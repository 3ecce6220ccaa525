/*
 * Names three sort choices: default, natural, or ordering driven by property sort attributes.
 */
namespace DynamicProps
{
  public enum DynPropertySortTypes
  {
    Default,
    Natural,
    UsePropertySortAttributes,
  }
}
