/*
 * xUnit tests that pin how the Core.DataModel result models convert through explicit casts. A
 * value round-trips. A null model reads as the type's default. A null nullable gives a model whose
 * Result is the default. BaseModel is valid only while ErrorMessage is null. ListModel copies its
 * source.
 */
using System;
using System.Collections.Generic;
using Core.DataModel;
using Xunit;

namespace CoreDataModel.Tests
{
    public class ResultModelTests
    {
        [Fact]
        public void ModelsConvertToAndFromPlainValues()
        {
            var guid = Guid.NewGuid();
            var list = new List<int> { 1, 2 };

            Assert.True((bool)(BaseModel)true);
            Assert.Equal(42L, (long)(LongResultModel)42L);
            Assert.Equal(1.5, (double)(DoubleResultModel)1.5);
            Assert.Equal(guid, (Guid)(GuidModel)guid);
            Assert.Equal("abc", (string)(StringModel)"abc");
            Assert.Equal("msg", (string)(MessageResultModel)"msg");
            Assert.Equal(list, (List<int>)(ListModel<int>)list);
        }

        [Fact]
        public void ValidityFollowsErrorMessageWithOnlyNullValid()
        {
            Assert.True(new BaseModel().IsValid);
            // Empty text already makes a model invalid, so validity is a null test rather than
            // IsNullOrEmpty.
            Assert.False(new BaseModel { ErrorMessage = string.Empty }.IsValid);
            Assert.False(new BaseModel { ErrorMessage = "error" }.IsValid);
            // Casting false to BaseModel gives an invalid model, and a null BaseModel casts to
            // false.
            Assert.False((bool)(BaseModel)false);
            Assert.False((bool)(BaseModel)null);
        }

        [Fact]
        public void NullModelsAndNullValuesGiveTheTypeDefault()
        {
            Assert.Equal(0L, (long)(LongResultModel)null);
            Assert.Equal(0.0, (double)(DoubleResultModel)null);
            Assert.Equal(Guid.Empty, (Guid)(GuidModel)null);
            Assert.Null((string)(StringModel)null);
            Assert.Null((string)(MessageResultModel)null);
            Assert.Null((List<int>)(ListModel<int>)null);

            Assert.Equal(0L, ((LongResultModel)(long?)null).Result);
            Assert.Equal(0.0, ((DoubleResultModel)(double?)null).Result);
            Assert.Equal(Guid.Empty, ((GuidModel)(Guid?)null).Result);
        }

        [Fact]
        public void ListModelCopiesItsSourceAndKeepsNullAsNull()
        {
            var source = new List<int> { 1 };
            var model = new ListModel<int>(source);
            // Items added to the source after construction do not reach the model, while the cast
            // back returns the model's own Items instance.
            source.Add(2);

            Assert.Single(model.Items);
            Assert.Null(new ListModel<int>(null).Items);
            Assert.Same(model.Items, (List<int>)model);
        }
    }
}
